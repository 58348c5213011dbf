''' <summary>Map: the registry's codes and texts read into the school's values.</summary>
Public Class MapTests

    <Fact>
    Public Sub AFlagIsReadWhateverTheCaseOfItsText()
        Assert.True(Map.Bool("True"))
        Assert.True(Map.Bool("SIM"))
        Assert.False(Map.Bool("False"))
    End Sub

End Class
