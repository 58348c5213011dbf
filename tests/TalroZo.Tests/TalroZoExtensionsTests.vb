''' <summary>How a term is named (TalroZoExtensions).</summary>
Public Class TalroZoExtensionsTests

    <Fact>
    Public Sub ATermIsNamedInWordsOrShortAndAnInterimOneSaysSo()
        Assert.Equal("Primeiro Período", 1.ToStringPeriodoExtenso())
        Assert.Equal("Segundo Período Intercalar", 2.ToStringPeriodoExtenso(True))
        Assert.Equal(5.ToStringPeriodo(), 5.ToStringPeriodoExtenso())
        Assert.Equal("1º P", 1.ToStringPeriodoReduzido())
        Assert.Equal("2º P Int", 2.ToStringPeriodoReduzido(True))
    End Sub

End Class
