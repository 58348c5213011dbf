Namespace GLOBAL_

Partial Public Class ExportacaoMISIService

    ' The classes' MISI codes follow the municipal export's: the subsystem's prefix and the class
    ' key (the subsystems keep their classes in separate databases, so the keys can repeat).

    ''' <summary>The MISI codes of the regular classes of the school year, by class.</summary>
    Private Sub ConstroiListaCodigosTurmasParaMISI_Regular(AnoLetivo As Integer)
        UtilXml._ListaCodigosTurmaMisiRegular = New InovarDal.DALENSINOBASICO.TurmaCollection() _
            .Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo, AnoLetivo).Load() _
            .ToDictionary(Function(t) t.Pk_Turma, Function(t) "REG_" & t.Pk_Turma)
    End Sub

    ''' <summary>The MISI codes of the vocational classes of the school year, by class.</summary>
    Private Sub ConstroiListaCodigosTurmasParaMISI_Profissional(AnoLetivo As Integer, IDEscola As Integer)
        UtilXml._ListaCodigosTurmaMisiProfissional = New BriteRix.DAL.TurmaCollection() _
            .Where(BriteRix.DAL.Turma.Columns.AnoLectivo, AnoLetivo).Load() _
            .ToDictionary(Function(t) t.Pk_Turma, Function(t) "PROF_" & t.Pk_Turma)
    End Sub

    ''' <summary>The MISI codes of the recurrent-education classes of the school year, by class.</summary>
    Private Sub ConstroiListaCodigosTurmasParaMISI_Recorrente(AnoLetivo As Integer, IDEscola As Integer)
        UtilXml._ListaCodigosTurmaMisiRecorrente = New InovarRecorrenteDAL.DAL.TurmaCollection() _
            .Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo, AnoLetivo).Load() _
            .ToDictionary(Function(t) t.Pk_Turma, Function(t) "REC_" & t.Pk_Turma)
    End Sub

    ''' <summary>The MISI codes of the adult-education classes of the school IDEscola, by class.</summary>
    Private Sub ConstroiListaCodigosTurmasParaMISI_EFA(IDEscola As Integer)
        UtilXml._ListaCodigosTurmaMisiEFA = New InovarDal.DALEducacaoFormacaoAdultos.TurmaCollection() _
            .Where(InovarDal.DALEducacaoFormacaoAdultos.Turma.Columns.Fk_Escola, IDEscola).Load() _
            .ToDictionary(Function(t) t.Pk_Turma, Function(t) "EFA_" & t.Pk_Turma)
    End Sub

    ''' <summary>
    ''' A class's name as the MISI file shows it: the school year's short name (e.g. "7.º") and the
    ''' class designation; the designation alone when the year has no short name.
    ''' </summary>
    Private Function DaNomeTurmaPeloAno(IDAno As Integer, Designacao As String, AnoLectivo As Integer) As String
        Dim ano As New InovarDal.DALIDENT.NomeAnoEscolar(IDAno)
        If ano.IsNew OrElse String.IsNullOrWhiteSpace(ano.NomeAbreviadoParaTurma) Then Return Designacao
        Return Trim(ano.NomeAbreviadoParaTurma) & " " & Designacao
    End Function

End Class

End Namespace
