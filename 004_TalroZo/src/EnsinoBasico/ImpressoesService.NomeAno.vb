Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' The name of a school year of a student's path: its curricular year as the path names it, else the year of
    ''' its key (BriteRix's GetDescricaoAnoCurricular: "5º Ano"; the vocational years 10 to 12).
    ''' </summary>
    Public Shared Function GetNomeAno(anoCurricular As String, idAnoEscolar As Integer, modalidade As ModalidadeDeEnsino) As String
        If Not String.IsNullOrWhiteSpace(anoCurricular) Then Return anoCurricular
        If idAnoEscolar <= 0 Then Return ""
        Return BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(idAnoEscolar, False)
    End Function

End Class
End Namespace
