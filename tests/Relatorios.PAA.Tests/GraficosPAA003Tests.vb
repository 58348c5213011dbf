Imports System.Data

Public Class GraficosPAA003Tests
    ''' <summary>
    ''' Flattens a chart's DataTable into "FieldName/SerieName=TotalField" strings so that the rows
    ''' and their order can be compared as one array.
    ''' </summary>
    Private Shared Function Linhas(g As Graph) As String()
        Return DirectCast(g.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(x) $"{x("FieldName")}/{x("SerieName")}={x("TotalField")}").ToArray()
    End Function

    <Fact>
    Public Sub Comparison_draws_a_bar_per_year_and_leaves_an_empty_chart_without_series()
        Dim r As New PAA_003Grafico_ComparacaoComPeriodosHomologos()
        Dim f As New PAA_003Grafico_ComparacaoComPeriodosHomologos.formula With {
            .graficoPorMomentoRealizacao = New List(Of PAA_003Grafico_ComparacaoComPeriodosHomologos.Dados) From {
                New PAA_003Grafico_ComparacaoComPeriodosHomologos.Dados With {.FieldName = "P1", .SerieName = "2023", .TotalField = 5},
                New PAA_003Grafico_ComparacaoComPeriodosHomologos.Dados With {.FieldName = "P1", .SerieName = "2024", .TotalField = 7}},
            .graficoPorMomentoRealizacaoLegenda = "Atividades",
            .graficoPublicoAlvo = New List(Of PAA_003Grafico_ComparacaoComPeriodosHomologos.Dados)}
        r.SetFormula(f)

        ' Each Dados item becomes one row, in list order.
        Assert.Equal({"P1/2023=5", "P1/2024=7"}, Linhas(r.Graph1))
        Dim serie = DirectCast(r.Graph1.Series.Single(), BarSeries)
        ' Bars are grouped by SerieName, so each year is its own bar within a moment.
        Assert.Equal("=Fields.SerieName", serie.SeriesGroup.Groupings.Single().Expression)
        ' A missing total is drawn as 0.
        Assert.Equal("=IsNull(Fields.TotalField, 0)", serie.Y)
        ' The empty audience list leaves Graph8 with no series and no data source, so it shows its
        ' no-data message instead of an empty chart.
        Assert.Empty(r.Graph8.Series)
        Assert.Null(r.Graph8.DataSource)
        Assert.Equal("Sem dados a apresentar", r.Graph8.NoDataMessage)
        ' The legend text becomes the title of the Y axis.
        Assert.Equal("Atividades", DirectCast(serie.CoordinateSystem, CartesianCoordinateSystem).YAxis.Title)
        ' The report's own data source is the formula object itself.
        Assert.Same(f, r.DataSource)
    End Sub

    <Fact>
    Public Sub Global_chart_draws_bars_by_moment_and_a_pie_of_the_whole()
        Dim r As New PAA_003Grafico_GlobalPorMomentoRealizacao()
        r.SetFormula(New PAA_003Grafico_GlobalPorMomentoRealizacao.formula With {
            .graficoPorMomentoRealizacao = New List(Of PAA_003Grafico_GlobalPorMomentoRealizacao.Dados) From {
                New PAA_003Grafico_GlobalPorMomentoRealizacao.Dados With {.FieldName = "P1", .SerieName = "Feitas", .TotalField = 6}},
            .graficoCircularGlobal = New List(Of PAA_003Grafico_GlobalPorMomentoRealizacao.Dados) From {
                New PAA_003Grafico_GlobalPorMomentoRealizacao.Dados With {.FieldName = "Feitas", .TotalField = 30},
                New PAA_003Grafico_GlobalPorMomentoRealizacao.Dados With {.FieldName = "Canceladas", .TotalField = 10}}})

        Assert.Equal({"P1/Feitas=6"}, Linhas(r.Graph1))
        ' The moment chart uses cartesian axes, while the global chart uses a polar system, so its
        ' bar series is drawn as a pie.
        Assert.IsType(Of CartesianCoordinateSystem)(r.Graph1.Series.Single().CoordinateSystem)
        Dim pie = DirectCast(r.Graph8.Series.Single(), BarSeries)
        Assert.IsType(Of PolarCoordinateSystem)(pie.CoordinateSystem)
        ' The pie's X sums TotalField, and rows with no SerieName print an empty series part.
        Assert.Equal("=sum(Fields.TotalField)", pie.X)
        Assert.Equal({"Feitas/=30", "Canceladas/=10"}, Linhas(r.Graph8))
    End Sub

    <Fact>
    Public Sub Global_chart_notes_box_hides_on_its_own_note()
        Dim r As New PAA_003Grafico_GlobalPorMomentoRealizacao()
        Dim f As New PAA_003Grafico_GlobalPorMomentoRealizacao.formula With {.ObservacoesGraficoCircularGlobal = "Nota"}
        ' With a note on the pie, HiddenByRule is expected to report TextBox36 as hidden and
        ' TextBox1 as shown.
        Assert.False(HiddenByRule(r.TextBox1, f, GetType(PAA_003Grafico_GlobalPorMomentoRealizacao)))
        Assert.True(HiddenByRule(r.TextBox36, f, GetType(PAA_003Grafico_GlobalPorMomentoRealizacao)))
    End Sub

    <Fact>
    Public Sub Vertical_bars_draw_the_planned_activities_and_grow_without_notes()
        Dim r As New PAA_003Graficos_PeriodosHomologosBarrasVerticais()
        Dim f As New PAA_003Graficos_PeriodosHomologosBarrasVerticais.formula With {
            .graficoAtividadesPrevistas = New List(Of PAA_003Graficos_PeriodosHomologosBarrasVerticais.Dados) From {
                New PAA_003Graficos_PeriodosHomologosBarrasVerticais.Dados With {.FieldName = "2024", .SerieName = "Previstas", .TotalField = 12}}}
        r.SetFormula(f)

        ' The planned activities go to Graph8.
        Assert.Equal({"2024/Previstas=12"}, Linhas(r.Graph8))
        Dim altura = r.Graph8.Bindings.Single(Function(b) b.PropertyPath = "Height")
        ' The height binding is evaluated with the formula and the report type: 25cm with no
        ' notes, and 8cm less, 17cm, once Observacoes is set.
        Assert.Equal("25cm", ExpressionEvaluator.Evaluate(altura.Expression, f, GetType(PAA_003Graficos_PeriodosHomologosBarrasVerticais)))
        f.Observacoes = "Nota"
        Assert.Equal("17cm", ExpressionEvaluator.Evaluate(altura.Expression, f, GetType(PAA_003Graficos_PeriodosHomologosBarrasVerticais)))
    End Sub
End Class
