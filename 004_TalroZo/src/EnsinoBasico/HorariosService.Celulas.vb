Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' Deletes one timetable cell. The cell is logged before the delete, while it still exists.
        ''' Its summaries are not touched.
        ''' </summary>
        Public Sub Del_Cell(pkHorario As Integer, ip As String, user As String)
            Dim log As New LogService(user, ip)
            log.CelulaHorarioApagada(pkHorario)
            InovarDal.DALIDENT.Horario.Delete(pkHorario)
        End Sub

        ''' <summary>
        ''' Whether two timetable hours ("08:30", "8:30") are the same time of day. Hours that do not
        ''' read as a time are compared as trimmed text.
        ''' </summary>
        Public Shared Function MesmaHora(hora1 As String, hora2 As String) As Boolean
            Dim t1, t2 As TimeSpan
            If TimeSpan.TryParse(If(hora1, "").Trim(), t1) AndAlso TimeSpan.TryParse(If(hora2, "").Trim(), t2) Then Return t1 = t2
            Return If(hora1, "").Trim() = If(hora2, "").Trim()
        End Function

        ''' <summary>
        ''' Whether a cell of the given day, starting at hora, starts after momento. A start hour
        ''' that does not read as a time counts as the start of the day.
        ''' </summary>
        Public Shared Function ComecaDepoisDe(dia As Date, hora As String, momento As DateTime) As Boolean
            Dim t As TimeSpan
            If Not TimeSpan.TryParse(If(hora, "").Trim(), t) Then t = TimeSpan.Zero
            Return dia.Date.Add(t) > momento
        End Function

    End Class
End Namespace
