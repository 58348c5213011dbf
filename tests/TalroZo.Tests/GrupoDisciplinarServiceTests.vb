Imports TalroZo

Public Class GrupoDisciplinarServiceTests

    <Fact>
    Public Sub TheTeachingGroupsAreKeyedByTheEnumValueAsTextAndTheArtisticCodesFollowInCodeOrder()
        Dim grupos = GrupoDisciplinarService.GetListaGrupoDisciplinas()

        Assert.Equal("Matemática", grupos("500"))
        Assert.Equal("1º Ciclo do ensino básico", grupos("110"))
        Assert.Equal("Piano", grupos("M17"))
        Assert.False(grupos.ContainsKey("Matematica"))
        ' The artistic codes come after every enum group, sorted by code.
        Dim codigos = grupos.Keys.SkipWhile(Function(k) IsNumeric(k)).ToList()
        Assert.Equal(GrupoDisciplinarArtistico.GetGrupos().Select(Function(g) g.Cod).OrderBy(Function(c) c).ToList(), codigos)
    End Sub

End Class
