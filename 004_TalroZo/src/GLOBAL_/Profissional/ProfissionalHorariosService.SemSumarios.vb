Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalHorariosService

        ''' <summary>
        ''' Deletes the class's vocational timetable cells of the day that have no summary (as
        ''' HorariosService.CheckHorarioJaComSumario finds them: same class, shift, date, period and offer),
        ''' as EnsinoBasico.HorariosService does for the regular classes.
        ''' </summary>
        Public Sub ApagarEventosDaTurmaSemSumarios(pkTurma As Integer, dia As Date, anoLectivo As Integer, user As String, ip As String)
            Dim srv As New BriteRix.DAL.HorariosService
            Dim celulas = BriteRix.DAL.DB.Select().From(BriteRix.DAL.HorarioData.Schema) _
                .Where(BriteRix.DAL.HorarioData.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(BriteRix.DAL.HorarioData.Columns.Data).IsBetweenAnd(dia.Date, dia.Date.AddDays(1).AddTicks(-1)) _
                .ExecuteAsCollection(Of BriteRix.DAL.HorarioDataCollection)()

            Dim semSumario = celulas.Where(Function(c) srv.CheckHorarioJaComSumario(New Dictionary(Of Integer, String) From {{c.Pk_HorarioDatas, ""}}) = "") _
                                    .Select(Function(c) c.Pk_HorarioDatas).ToList()
            srv.ApagaDoHorario(semSumario, user, True)
        End Sub

        ''' <summary>
        ''' The same on every day of that weekday of the vocational school year (from the start of its
        ''' 1st period to the end of its 3rd).
        ''' </summary>
        Public Sub ApagarEventosDaTurmaSemSumarios(pkTurma As Integer, diaDaSemana As DayOfWeek, anoLectivo As Integer, user As String, ip As String)
            Dim ano As New BriteRix.DAL.AnoLectivo(BriteRix.DAL.AnoLectivo.Columns.Ano, anoLectivo)
            If ano.IsNew Then Return
            For Each d In DiasDaSemanaEntre(ano.P1DataInicio, ano.P3DataFim, diaDaSemana)
                ApagarEventosDaTurmaSemSumarios(pkTurma, d, anoLectivo, user, ip)
            Next
        End Sub

        ''' <summary>The days between inicio and fim (both included) that fall on that weekday.</summary>
        Public Shared Function DiasDaSemanaEntre(inicio As Date, fim As Date, diaDaSemana As DayOfWeek) As List(Of Date)
            Dim result As New List(Of Date)
            Dim d = inicio.Date.AddDays((CInt(diaDaSemana) - CInt(inicio.DayOfWeek) + 7) Mod 7)
            While d <= fim.Date
                result.Add(d)
                d = d.AddDays(7)
            End While
            Return result
        End Function

    End Class
End Namespace
