Public Class FSEServiceTests

    <Fact>
    Public Sub TheFseTrainingAreasCarryTheCnaefCodeBesideItsName()
        Dim areas = (New BriteRix.DAL.FSEService).GetAreasFormacao()

        Assert.Equal("Electrónica e automação", areas.First(Function(a) a.Item1 = "523").Item2)
        Assert.Equal("Hotelaria e restauração", areas.First(Function(a) a.Item1 = "811").Item2)
    End Sub

End Class
