Imports InovarDal
Imports MilaLia.Core.[Shared]

Namespace EnsinoBasico.PresencasProfessor
    ''' <summary>
    ''' The teachers' absences (D_ProfessorFalta of the identification database), for the summary
    ''' checks and their monitoring. Deleted absences (DeletedOn set) never count.
    ''' </summary>
    Public Class PresencaService

        ''' <summary>
        ''' The application an absence was recorded in, as the absence table stores it: "Profissional"
        ''' for professional classes, "Regular" for the others.
        ''' </summary>
        Public Shared Function AppItemToDBField(app As AppItem) As String
            Return If(app = AppItem.Profissional, "Profissional", "Regular")
        End Function

        ''' <summary>False when the teacher is marked absent for exactly that lesson (see ProfessorFaltasChecker).</summary>
        Public Function GetIfTeacherCanDoSummary(dia As Date, horainicio As String, horatermo As String, pkDisciplina As Integer,
                                                 turno As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer,
                                                 pkTipoDisciplina As Integer, pkProfessor As Integer, grupoApoio As String,
                                                 pkActividade As Integer, aplicacaoOrigem As AppItem) As Boolean
            Return New ProfessorFaltasChecker(dia, dia, pkProfessor).GetIfTeacherCanDoSummary(dia, horainicio, horatermo, pkDisciplina, turno, pkTurma,
                                                 pkGrupoOpcaoDisciplinar, pkTipoDisciplina, pkProfessor, grupoApoio, pkActividade, aplicacaoOrigem)
        End Function

        ''' <summary>The absences whose day falls in the interval (both days included).</summary>
        Public Function ListarFaltasNoIntervalo(inicio As Date, fim As Date) As DALIDENT.ProfessorFaltumCollection
            Return DALENSINOBASICO.DB.Select().From(DALIDENT.ProfessorFaltum.Schema).
                Where(DALIDENT.ProfessorFaltum.Columns.DeletedOn).IsNull.
                And(DALIDENT.ProfessorFaltum.Columns.Dia).IsBetweenAnd(inicio.Date, fim.Date.AddDays(1).AddSeconds(-1)).
                ExecuteAsCollection(Of DALIDENT.ProfessorFaltumCollection)()
        End Function

        ''' <summary>Absences in lessons: neither a support group nor a non-teaching activity.</summary>
        Public Shared Function ListarFaltasParaMonitorizacaoSumarios(inicio As Date, fim As Date, app As AppItem, idProfessor As Integer) As DataTable
            Return ListarFaltas(inicio, fim, app, idProfessor, "ISNULL(GrupoApoio, '') = '' AND ISNULL(FK_ActividadeNaoLectiva, 0) <= 0")
        End Function

        ''' <summary>Absences in support sessions (with a support group).</summary>
        Public Shared Function ListarFaltasApoioParaMonitorizacaoSumarios(inicio As Date, fim As Date, app As AppItem, idProfessor As Integer) As DataTable
            Return ListarFaltas(inicio, fim, app, idProfessor, "ISNULL(GrupoApoio, '') <> ''")
        End Function

        ''' <summary>Absences in non-teaching activities.</summary>
        Public Shared Function ListarFaltasAtividadeNaoLetivasParaMonitorizacaoSumarios(inicio As Date, fim As Date, app As AppItem, idProfessor As Integer) As DataTable
            Return ListarFaltas(inicio, fim, app, idProfessor, "ISNULL(FK_ActividadeNaoLectiva, 0) > 0")
        End Function

        ''' <summary>
        ''' The absences of an application in the interval, with the column names the monitoring
        ''' matches on: Dia as yyyyMMdd text (DiaAsDate the date), the keys as 0 when unset. A
        ''' teacher of 0 or less means every teacher.
        ''' </summary>
        Private Shared Function ListarFaltas(inicio As Date, fim As Date, app As AppItem, idProfessor As Integer, filtro As String) As DataTable
            Dim q = "SELECT CONVERT(VARCHAR(8), Dia, 112) AS Dia, Dia AS DiaAsDate, HoraInicio, HoraTermo, " &
                "ISNULL(FK_Professor, 0) AS ProfessorId, ISNULL(FK_Turma, 0) AS TurmaId, ISNULL(FK_Disciplina, 0) AS DisciplinaId, " &
                "ISNULL(FK_GrupoOpcaoDisciplinar, 0) AS GrupoOpcaoId, ISNULL(FK_TipoDisciplina, 0) AS TipoDisciplinaId, " &
                "ISNULL(NumeroTurno, 0) AS Turno, ISNULL(GrupoApoio, '') AS GrupoApoio, ISNULL(FK_ActividadeNaoLectiva, 0) AS ActividadeNaoLectivaId " &
                "FROM " & DALIDENT.Tables.ProfessorFaltum & " WHERE DeletedOn IS NULL AND Aplicacao = @aplicacao " &
                "AND Dia >= @inicio AND Dia < @fim AND " & filtro
            If idProfessor > 0 Then q &= " AND FK_Professor = @idProfessor"
            Return MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, q,
                                      MilaLia.Core.SQL.Parameter("aplicacao", AppItemToDBField(app)),
                                      MilaLia.Core.SQL.Parameter("inicio", inicio.Date),
                                      MilaLia.Core.SQL.Parameter("fim", fim.Date.AddDays(1)),
                                      MilaLia.Core.SQL.Parameter("idProfessor", idProfessor))
        End Function

    End Class
End Namespace
