Imports TalroZo.EnsinoBasico.Vocacional

Public Class VocacionalServiceTests

    <Fact>
    Public Sub TheSubjectAverageIsTheModuleGradesOverTheNumberOfModules()
        Assert.Equal(13.5, VocacionalService.CalculaMediaDisciplina({12.0, 15.0}, 2))
        ' A subject with no modules averages 0 rather than dividing by zero.
        Assert.Equal(0.0, VocacionalService.CalculaMediaDisciplina(Enumerable.Empty(Of Double)(), 0))
    End Sub

End Class
