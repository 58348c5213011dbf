''' <summary>
''' Tests that build list reports from a Construtor that fills the header, rows added through the
''' AddSource methods, and flags that show or hide fields. They then check the bound rows, the order
''' of those rows and the field values.
''' </summary>
Public Class ListasTests
    <Fact>
    Public Sub EB032_binds_the_summaries_added_in_order_under_the_header_of_its_Construtor()
        Dim construtor As New EB032.Construtor With {.IDRelatorio = "EB032", .AnoLetivo = "2024/2025", .Escola = "Escola A", .NomeTurma = "7.º A", .MostraDataImpressao = False}
        Dim r As New EB032(construtor, True)
        r.AddSource(New EB032.Formula With {.NumSumario = "1", .Disciplina = "Matemática"})
        r.AddSource(New EB032.Formula With {.NumSumario = "2", .Disciplina = "Português"})
        ' SetToReport binds the rows in the order in which AddSource received them.
        r.SetToReport()

        Dim linhas = DirectCast(r.DataSource, List(Of EB032.Formula))
        Assert.Equal({"1", "2"}, linhas.Select(Function(x) x.NumSumario))
        Assert.Equal("Matemática", ExpressionEvaluator.Evaluate(r.txtDisciplina.Value, linhas(0)))
        Assert.Equal("Escola A", r.txtEscola.Value)
        ' MostraDataImpressao set to False hides the print date, and with the True constructor
        ' argument the funding logo is expected to be visible.
        Assert.False(r.txtDataImpressao.Visible)
        Assert.True(r.picLogotipoFinanciamento.Visible)
    End Sub

    <Fact>
    Public Sub EB178_and_EB178b_count_in_hours_or_in_lessons()
        ' ValoresEmHoras picks the unit label: True gives "Horas" and False gives "Tempos".
        Assert.Equal("Horas", New EB178(New EB178.Construtor With {.ValoresEmHoras = True}).txtUnidade.Value)
        Assert.Equal("Tempos", New EB178b(New EB178b.Construtor With {.ValoresEmHoras = False}).txtUnidade.Value)
    End Sub

    <Fact>
    Public Sub EB234_orders_the_profile_by_domain_then_parameter_and_shows_the_result_only_when_asked()
        Dim r As New EB234(New EB234.Construtor With {.Transita = "Aprovado"}, New EB234.Configuracao With {.MostraTransita = False})
        r.AddSourceToPerfilDominios({
            New EB234.PerfilDominioRaw With {.Parametro = "b", .OrdemDominio = 2, .OrdemParametro = 1},
            New EB234.PerfilDominioRaw With {.Parametro = "c", .OrdemDominio = 1, .OrdemParametro = 2},
            New EB234.PerfilDominioRaw With {.Parametro = "a", .OrdemDominio = 1, .OrdemParametro = 1}})

        ' Rows are sorted by OrdemDominio, then OrdemParametro: a (1,1), c (1,2), b (2,1).
        Assert.Equal({"a", "c", "b"}, r.PerfilDominios.Select(Function(x) x.Parametro))
        Assert.Equal("Aprovado", r.txtTransita.Value)
        ' The result text is filled even when the configuration hides it.
        Assert.False(r.txtTransita.Visible)
    End Sub
End Class
