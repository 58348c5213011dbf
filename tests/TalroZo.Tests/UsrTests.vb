' Tests the student import: the text listing failed rows, ImportaRegistos leaving errored or empty
' records as they are, loading a CSV file, and the course lookup for id 0. Each test builds
' RegistoImportacao records or a temporary CSV and checks states and messages.
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA.DTO
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA.Identificacao

Public Class UsrTests

    <Fact>
    Public Sub TheImportErrorsListTheRowsInErrorOrNotImportedOnly()
        Dim importado As New RegistoImportacao(2, New Aluno()) With {.Estado = Status.Importado}
        Dim emErro As New RegistoImportacao(3, New Aluno()) With {.Estado = Status.Erro, .Erro = "Número de processo inválido"}
        Dim naoImportado As New RegistoImportacao(5, New Aluno()) With {.Estado = Status.NaoImportado, .Erro = "O aluno não existe."}

        ' Only rows in Erro or NaoImportado are listed, joined by Environment.NewLine: an error
        ' reads ERRO: and its message, a skipped row Não importado. and its reason; otherwise, or
        ' for Nothing, the text is empty.
        Dim s = ImportacaoService.GetErrosRegistosPrettyPrint({importado, emErro, naoImportado})

        Assert.Equal("Linha nº 3: ERRO: Número de processo inválido" & Environment.NewLine &
                     "Linha nº 5: Não importado. O aluno não existe.", s)
        Assert.Equal("", ImportacaoService.GetErrosRegistosPrettyPrint({importado}))
        Assert.Equal("", ImportacaoService.GetErrosRegistosPrettyPrint(Nothing))
    End Sub

    <Fact>
    Public Sub TheImportLeavesRowsAlreadyInErrorAsTheyAre()
        Dim emErro As New RegistoImportacao(4, New Aluno() With {.NumeroProcesso = 12}) With {.Estado = Status.Erro, .Erro = "linha inválida"}
        Dim semDados As New RegistoImportacao(6, Nothing)

        ' ToList runs the import; the errored record keeps its state and message, and the record
        ' built without a student comes back PorImportar.
        Dim r = New ImportacaoService().ImportaRegistos({emErro, semDados}, ActualizacaoPor.Processo, True, 2024, 1, "user", "127.0.0.1").ToList()

        Assert.Equal(Status.Erro, r(0).Estado)
        Assert.Equal("linha inválida", r(0).Erro)
        Assert.Equal(Status.PorImportar, r(1).Estado)
    End Sub

    <Fact>
    Public Sub ACsvRowWithFewerFieldsThanTheColumnsIsReportedAsAnError()
        ' A Guid in N format makes the temporary file name unique to each run.
        Dim Ficheiro = IO.Path.Combine(IO.Path.GetTempPath(), "alunos-" & Guid.NewGuid().ToString("N") & ".csv")
        IO.File.WriteAllText(Ficheiro, "123;Ana" & Environment.NewLine)
        Dim importador As New ImportadorDadosAlunosCSV(Ficheiro)

        importador.CarregaDados(ActualizacaoPor.Processo)

        Assert.Contains("Linha nº 1: ERRO:", importador.GetErrosCarregamento())
    End Sub

    <Fact>
    Public Sub AnEmptyCsvFileLoadsNoRowsAndNoErrors()
        Dim Ficheiro = IO.Path.Combine(IO.Path.GetTempPath(), "alunos-" & Guid.NewGuid().ToString("N") & ".csv")
        IO.File.WriteAllText(Ficheiro, "")
        Dim importador As New ImportadorDadosAlunosCSV(Ficheiro)

        importador.CarregaDados(ActualizacaoPor.Processo)

        Assert.Equal("", importador.GetErrosCarregamento())
    End Sub

    <Fact>
    Public Sub ABasicEducationCourseWithNoIdHasNoCourseDefinedInCode()
        Assert.Null(Cursos.GetFromEnsinoBasicoCursoID(0))
    End Sub

End Class
