' Builds agendas for a teacher, a class, or all of a teacher's classes by delegating to the
' regular and recurring agenda services. Each call is made only when SubSistema reports that
' subsystem is enabled. GetAgendaTurmasDoProf reuses GetAgendaTurma once per class and
' concatenates the results.
Imports MilaLia.Core.Shared

Namespace API.Agenda
    Public Class AgendaService

        Public Shared Function GetAgendaProf(inicio As Date, fim As Date, idProf As Integer) As List(Of Models.EventoAgenda)
            Dim eventos As New List(Of Models.EventoAgenda)

            ' Regular events come first, then recurring ones, both prefixed with class names; no
            ' merging or de-duplication happens.
            If SubSistema.TemRegular Then eventos.AddRange(Agenda.AgendaRegularService.GetAgenda(inicio, fim, idProf, Nothing, True))

            If SubSistema.TemProfissional(False) Then
            End If

            If SubSistema.TemRecorrente Then eventos.AddRange(RecorrenteAPIService.GetAgenda(inicio, fim, idProf, Nothing, True))

            Return eventos
        End Function

        Public Shared Function GetAgendaTurma(inicio As Date, fim As Date, idTurma As Integer, app As AppItem, comNomeTurma As Boolean) As List(Of Models.EventoAgenda)
            Dim eventos As New List(Of Models.EventoAgenda)

            ' At most one subsystem answers, chosen by app. A disabled subsystem or an app value
            ' with no branch yields the empty list.
            If app = AppItem.Regular AndAlso SubSistema.TemRegular Then Return Agenda.AgendaRegularService.GetAgenda(inicio, fim, Nothing, idTurma, comNomeTurma)
            If app = AppItem.Profissional AndAlso SubSistema.TemProfissional(False) Then
            End If
            If app = AppItem.Recorrente AndAlso SubSistema.TemRecorrente Then Return RecorrenteAPIService.GetAgenda(inicio, fim, Nothing, idTurma, comNomeTurma)

            Return eventos
        End Function

        Public Shared Function GetAgendaTurmasDoProf(inicio As Date, fim As Date, idProf As Integer, anoLetivo As Integer) As List(Of Models.EventoAgenda)
            Dim eventos As New List(Of Models.EventoAgenda)

            ' Each class carries its own Aplicacao, so one teacher's classes can be served by
            ' different subsystems in a single call.
            Dim turmas = (New API.Turmas.TurmaRegularService).GetListaTurmasDoProfessorActivoOuDT(idProf, anoLetivo)
            For Each t In turmas
                eventos.AddRange(GetAgendaTurma(inicio, fim, t.Id, t.Aplicacao, True))
            Next
            Return eventos
        End Function

    End Class
End Namespace
