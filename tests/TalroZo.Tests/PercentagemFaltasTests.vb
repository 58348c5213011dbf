Imports TalroZo.EnsinoBasico

''' <summary>
''' PercentagemDoMaximoFaltas gives unjustified absences as a whole percentage of the maximum, which
''' is given as text. 5 of "10" is 50, 1 of "3" is 33 rounded down, and 12 of " 10 " is 120 once
''' trimmed. An empty, missing, zero or non-numeric maximum gives 0.
''' </summary>
Public Class PercentagemFaltasTests

    <Fact>
    Public Sub TheUnjustifiedAbsencesAreAWholeShareOfTheOffersMaximumRoundedDown()
        Assert.Equal(50, MatriculaService.PercentagemDoMaximoFaltas(5, "10"))
        Assert.Equal(33, MatriculaService.PercentagemDoMaximoFaltas(1, "3"))
        ' Past the maximum the share goes on above 100.
        Assert.Equal(120, MatriculaService.PercentagemDoMaximoFaltas(12, " 10 "))
    End Sub

    <Fact>
    Public Sub AnOfferWithoutAMaximumGivesNoShare()
        Assert.Equal(0, MatriculaService.PercentagemDoMaximoFaltas(4, ""))
        Assert.Equal(0, MatriculaService.PercentagemDoMaximoFaltas(4, Nothing))
        Assert.Equal(0, MatriculaService.PercentagemDoMaximoFaltas(4, "0"))
        Assert.Equal(0, MatriculaService.PercentagemDoMaximoFaltas(4, "n/a"))
    End Sub

End Class
