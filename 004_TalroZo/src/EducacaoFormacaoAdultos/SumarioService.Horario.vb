Imports InovarDal.DataAcessFactorys
Imports InovarDal.EFAOrmModel
Imports ServiceStack.OrmLite
Imports TalroZo.DALDTOs

Namespace EducacaoFormacaoAdultos
    Partial Public Class SumarioService

        ''' <summary>
        ''' Deletes the EFA summaries (with their absences) of the event's class and subject inside the
        ''' range, on the event's weekday and at its start time.
        ''' </summary>
        Public Sub ApagaSumarioEntreDatas(schedule As DTOHorario, inicio As Date, termo As Date, user As String, ip As String)
            Dim sumarios = SumariosDoEvento(EFASumariosFactory.GetSumarioByIdTurmaInicioFim(schedule.FK_Turma, inicio.Date, termo.Date),
                                            schedule.FK_Disciplina, schedule.Dia, schedule.HoraInicio)
            If Not sumarios.Any Then Return

            Dim ids = sumarios.Select(Function(s) s.Id).ToList()
            Using db = InovarDal.EFADataConnection.DBFactory.OpenDbConnection()
                db.Delete(Of SumarioAusencia)(Function(a) ids.Contains(a.IdSumario))
                db.DeleteByIds(Of Sumario)(ids)
            End Using
            ' Logged as the regular summaries' deletion is (HorariosService.DeleteSumariosDoEventoEntreDatas).
            Call New LogService(user, ip).SetLog("ApagaSumariosEntreDatas::" & inicio.ToString("dd-MM-yyyy") & "//" & termo.ToString("dd-MM-yyyy") & "::" & String.Join(",", ids))
        End Sub

        ''' <summary>
        ''' The summaries of one recurring event: the subject's, on the weekday of dia, starting at
        ''' horaInicio (a time of day; none when it is not one).
        ''' </summary>
        Public Shared Function SumariosDoEvento(sumarios As IEnumerable(Of Sumario), idDisciplina As Integer, dia As Date, horaInicio As String) As List(Of Sumario)
            Dim hora As TimeSpan
            If sumarios Is Nothing OrElse Not TimeSpan.TryParse(If(horaInicio, "").Trim(), hora) Then Return New List(Of Sumario)
            Return sumarios.Where(Function(s) s.IdDisciplina = idDisciplina AndAlso s.Data.DayOfWeek = dia.DayOfWeek AndAlso s.Inicio.TimeOfDay = hora).ToList()
        End Function

    End Class
End Namespace
