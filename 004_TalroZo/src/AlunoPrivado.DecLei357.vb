Partial Public Module AlunoPrivado

    ''' <summary>
    ''' The school part of a Dec.-Lei 357 enrolment for AlunosMISI (MatriculaDecLei357 is private to this
    ''' module). IDMatricula is the Dec.-Lei 357 enrolment and IDModalidade its modality, as
    ''' ExportacaoMISIService.DaListaAlunosParaExportacaoMISI_DecLei357 puts them in the student's record.
    ''' </summary>
    Friend Function InformacaoEscolarDecLei357(ByVal MomentoExportacao As Integer, ByVal AnoLectivo As Integer, ByVal IDMatricula As Integer, ByVal IDModalidade As Integer,
                                               ByVal CodigoTurmaMisi As String, ByVal DataMaxima As String, ByVal DataLimiteMomentoZero As String) As XElement
        Return MatriculaDecLei357(MomentoExportacao, AnoLectivo, IDMatricula, IDModalidade, CodigoTurmaMisi, DataMaxima, DataLimiteMomentoZero)
    End Function

End Module
