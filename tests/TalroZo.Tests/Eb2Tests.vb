Public Class Eb2Tests

    <Fact>
    Public Sub TheFseTrainingAreasCarryTheCnaefCodeBesideItsName()
        Dim areas = (New BriteRix.DAL.FSEService).GetAreasFormacao()

        Assert.Equal("Electrónica e automação", areas.First(Function(a) a.Item1 = "523").Item2)
        Assert.Equal("Hotelaria e restauração", areas.First(Function(a) a.Item1 = "811").Item2)
    End Sub

    <Fact>
    Public Sub TheFseTrainingAreaCodesAreThreeDigitsAndUnique()
        Dim areas = (New BriteRix.DAL.FSEService).GetAreasFormacao()

        Assert.All(areas, Sub(a) Assert.Matches("^\d{3}$", a.Item1))
        Assert.Equal(areas.Count, areas.Select(Function(a) a.Item1).Distinct().Count())
    End Sub

End Class
