''' <summary>
''' Service time of a staff member's record, in days.
''' </summary>
Public Class TempoServicoService

    ''' <summary>
    ''' The days of service from the start of the record (not before 1 January of the year it was
    ''' recorded for) to the given day, both included. Part-time service counts in proportion to the
    ''' weekly hours over the full-time hours, for teaching and non-teaching staff alike; a record
    ''' without full-time hours counts whole days. Rounded down to whole days.
    ''' </summary>
    Public Function DaTempoDecorrido(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal horarioCompleto As Double, ByVal horarioSemanal As Double,
                                     ByVal isDocente As Boolean, ByVal anoRegisto As Integer) As Integer
        Dim inicio As Date = dataInicio.Date
        If anoRegisto > 0 AndAlso inicio < New Date(anoRegisto, 1, 1) Then inicio = New Date(anoRegisto, 1, 1)
        If dataFim.Date < inicio Then Return 0
        Dim dias As Integer = CInt((dataFim.Date - inicio).TotalDays) + 1
        ' The proportion of a full-time schedule, as SIOE's regime of work duration reads the two hours.
        If horarioCompleto <= 0 OrElse horarioSemanal <= 0 OrElse horarioSemanal >= horarioCompleto Then Return dias
        Return CInt(Math.Floor(dias * horarioSemanal / horarioCompleto))
    End Function

End Class
