Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' Scheduling the recovery season's exams: the exams enrolled in a season, one row per subject
    ''' and module, with what tells two exams of one slot apart (the subject's Sigla and the
    ''' module's Codigo or its Ordem in the distribution).
    ''' </summary>
    Public Class EscalonarCalendarioService

        ''' <summary>
        ''' The distinct subject-module pairs enrolled in the season (PK_Disciplina, Sigla,
        ''' PK_ModuloCurricular, Codigo, Ordem); Ordem is the module's place in the distribution of
        ''' the enrolment line, as DaListaDisciplinasModulosAlunoProvaRecuperacao reads it.
        ''' </summary>
        Public Function GetProvasParaCalendario(IDEpoca As Integer) As DataTable
            Return MilaLia.Core.SQL.Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "SELECT DISTINCT C_Disciplina.PK_Disciplina, C_Disciplina.Sigla, C_ModuloCurricular.PK_ModuloCurricular, C_ModuloCurricular.Codigo, M_DistribuicaoModulo.Ordem " &
                "FROM M_ProvaRecuperacao " &
                "INNER JOIN C_Disciplina ON M_ProvaRecuperacao.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "INNER JOIN C_ModuloCurricular ON M_ProvaRecuperacao.FK_Modulo = C_ModuloCurricular.PK_ModuloCurricular " &
                "LEFT OUTER JOIN M_LinhaMatriculaModulo ON M_ProvaRecuperacao.FK_LinhaMatriculaModulo = M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo " &
                "LEFT OUTER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                "WHERE M_ProvaRecuperacao.FK_EpocaRecuperacao = @Epoca",
                MilaLia.Core.SQL.Parameter("@Epoca", IDEpoca))
        End Function

    End Class
End Namespace
