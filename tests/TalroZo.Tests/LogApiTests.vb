Imports LogApi = TalroZo.EnsinoBasico.Log.API

Public Class LogApiTests

    <Fact>
    Public Sub TheFiltersOfALogTypeAreThoseItsClassesOffer()
        Assert.Equal({LogApi.Filtro.NumeroProcesso, LogApi.Filtro.NomeAluno, LogApi.Filtro.Disciplina, LogApi.Filtro.IntervaloDatas},
                     LogApi.ListarFiltrosDisponiveis(LogApi.Tipo.ApagaExame).ToArray())
        ' A type no class reads offers no filter.
        Assert.Empty(LogApi.ListarFiltrosDisponiveis(LogApi.Tipo.na))
    End Sub

End Class
