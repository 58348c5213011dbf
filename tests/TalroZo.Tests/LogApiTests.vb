Imports LogApi = TalroZo.EnsinoBasico.Log.API

Public Class LogApiTests

    <Fact>
    Public Sub TheFiltersOfALogTypeAreThoseItsClassesOffer()
        Assert.Equal({LogApi.Filtro.NumeroProcesso, LogApi.Filtro.NomeAluno, LogApi.Filtro.Disciplina, LogApi.Filtro.IntervaloDatas},
                     LogApi.ListarFiltrosDisponiveis(LogApi.Tipo.ApagaExame).ToArray())
        ' A type no class reads offers no filter.
        Assert.Empty(LogApi.ListarFiltrosDisponiveis(LogApi.Tipo.na))
    End Sub

    <Fact>
    Public Sub AGradeSavedByTermShowsItsThreeTermGradesInItsSummary()
        Dim entrada As New TalroZo.EnsinoBasico.Log.NotaAlunoGravadaMatricula.DTOLog()
        ' An entry saved by term carries no semester grades.
        entrada.Data.AsNotasEmSemestres = Nothing
        entrada.Data.AsNotas.Nota1P = "3"
        entrada.Data.AsNotas.Nota2P = "4"
        entrada.Data.AsNotas.Nota3P = "5"
        Assert.EndsWith("1ª P:3, 2ª P:4, 3ª P:5", entrada.FriendlyID())
    End Sub

End Class
