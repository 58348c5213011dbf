Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' The MISI parameter of a class subject for one pupil: the pupil's own row of D_DisciplinaTurmaMISIAlunos
    ''' (same enrolment, class and curricular matrix as the class subject) when it holds one, else the class subject's
    ''' parameter passed in. A class subject whose MISI code is not the one given keeps the parameter passed in.
    ''' </summary>
    Public Function DaParametroDisciplinaTurmaMISIAluno(ByVal PkMatricula As Integer, ByVal PkDisciplinaTurmaMISI As Integer, ByVal CodigoMISI As Integer, ByVal ParametroPorDefeito As String) As String
        Dim Dtm As New DALENSINOBASICO.DisciplinaTurmaMISI(PkDisciplinaTurmaMISI)
        If Dtm.IsNew Then Return ParametroPorDefeito
        If CodigoMISI <> 0 AndAlso Dtm.CodigoMISI <> CodigoMISI Then Return ParametroPorDefeito

        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                                   "SELECT TOP 1 ParametroDisciplina FROM D_DisciplinaTurmaMISIAlunos WHERE (Fk_Matricula = @Mat) AND (Fk_Turma = @Turma) AND (Fk_MatrizCurricular = @Matriz) AND (ISNULL(ParametroDisciplina, '') <> '')",
                                   SQL.Parameter("Mat", PkMatricula), SQL.Parameter("Turma", Dtm.Fk_Turma), SQL.Parameter("Matriz", Dtm.Fk_MatrizCurricular))
        If T.Rows.Count = 0 Then Return ParametroPorDefeito
        Return T.Rows(0).Try("ParametroDisciplina", ParametroPorDefeito)
    End Function

End Class
End Namespace
