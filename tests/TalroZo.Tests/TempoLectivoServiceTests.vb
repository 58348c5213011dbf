Imports TalroZo.EnsinoBasico

Public Class TempoLectivoServiceTests

    ''' <summary>
    ''' The slots are listed out of order, yet DaTempo still names them in ascending order.
    ''' </summary>
    Private Shared ReadOnly Tempos As Tuple(Of Integer, String, String)() = {
        Tuple.Create(2, "09:05", "09:50"), Tuple.Create(1, "08:15", "09:00"), Tuple.Create(3, "10:05", "10:50")}

    <Fact>
    Public Sub ALessonIsNamedByTheClassSlotsItTakes()
        ' The lesson's start and end match the start of slot 1 and the end of slot 2, so both are
        ' named.
        Assert.Equal("1, 2", TempoLectivoService.DaTempo(Tempos, "08:15", "09:50"))
        Assert.Equal("3", TempoLectivoService.DaTempo(Tempos, "10:05", "10:50"))
    End Sub

    <Fact>
    Public Sub ALessonOutsideTheSlotsOrWithoutTimesKeepsItsClockRange()
        ' When no slot matches, the times are not clock values, or the slot list is empty, the
        ' result is start and end joined by " - ".
        Assert.Equal("11:00 - 11:45", TempoLectivoService.DaTempo(Tempos, "11:00", "11:45"))
        Assert.Equal("n/a - n/a", TempoLectivoService.DaTempo(Tempos, "n/a", "n/a"))
        Assert.Equal("08:15 - 09:00", TempoLectivoService.DaTempo(New Tuple(Of Integer, String, String)() {}, "08:15", "09:00"))
    End Sub

End Class
