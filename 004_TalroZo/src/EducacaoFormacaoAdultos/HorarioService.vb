Imports TalroZo.DALDTOs

Namespace EducacaoFormacaoAdultos
    ''' <summary>
    ''' The timetable events of the adult-education (EFA) classes. Their lessons are rows of the
    ''' shared timetable (DALIDENT.Horario with the EFA origin application, as HorariosService reads
    ''' them); their summaries are the EFA summaries (SumarioService).
    ''' </summary>
    Public Class HorarioService

        ''' <summary>Whether the EFA lesson of the event has its summary (Id: the summary's key).</summary>
        Public Function GetSummaryEventStatus(schedule As DTOHorarioDocenteConjunto) As EnsinoBasico.SumariosService.EventStatus
            Dim s = SumarioService.Get_Sumario(schedule.FK_Disciplina, schedule.FK_Turma, schedule.Dia, schedule.HoraInicio, schedule.HoraTermo)
            Return New EnsinoBasico.SumariosService.EventStatus With {.Id = s.PK_ProfessorSumario, .IsFilled = s.PK_ProfessorSumario > 0}
        End Function

        ''' <summary>
        ''' Deletes the rows of this recurring event inside the range (same weekday and times); the
        ''' summaries are left to SumarioService.ApagaSumarioEntreDatas.
        ''' </summary>
        Public Sub DeleteEventoEntreDatas(schedule As DTOHorario, inicio As Date, termo As Date, user As String, ip As String)
            ' The rows sit in the shared timetable, so the regular deletion (by class, subject, times and weekday) removes them.
            Call New EnsinoBasico.HorariosService().DeleteEventoEntreDatas(schedule, inicio, termo, user, ip)
        End Sub

    End Class
End Namespace
