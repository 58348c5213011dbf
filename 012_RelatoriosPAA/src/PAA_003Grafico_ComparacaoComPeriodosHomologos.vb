' Fills a report that shows two bar charts side by side with text fields such as a title,
' subtitles and observations. SetFormula passes each of the two Dados lists in a formula to
' graficoBarras, along with its legend string. graficoBarras copies the rows into a DataTable and
' builds the chart's groups, axes, bar series and colour palette in code. After that, the whole
' formula object becomes the report's data source, so its other text properties can bind to report
' items.
Partial Public Class PAA_003Grafico_ComparacaoComPeriodosHomologos
    Inherits Telerik.Reporting.Report

    Private cores As New List(Of System.Drawing.Color)

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The formula must not be Nothing, because its properties are read straight away. Each legend
    ''' string ends up as the Y-axis title of its chart, not as legend text.
    ''' </summary>
    Sub SetFormula(formula As PAA_003Grafico_ComparacaoComPeriodosHomologos.formula)
        graficoBarras(Graph1, formula.graficoPorMomentoRealizacao, formula.graficoPorMomentoRealizacaoLegenda)
        graficoBarras(Graph8, formula.graficoPublicoAlvo, formula.graficoPublicoAlvoLegenda)
        ' The charts already have their own DataTable sources, so this binding only feeds the
        ' report's other items.
        Me.DataSource = formula
    End Sub

    Public Class formula
        Public Property graficoPorMomentoRealizacao As List(Of Dados)
        Public Property graficoPorMomentoRealizacaoLegenda As String
        Public Property graficoPublicoAlvo As List(Of Dados)
        Public Property graficoPublicoAlvoLegenda As String
        Public Property Titulo As String
        Public Property SubTituloPrimeiroGrafico As String
        Public Property SubTituloSegundoGrafico As String
        Public Property ObservacoesGraficoPorMomentoRealizacao As String
        Public Property ObservacoesGraficoPublicoAlvo As String
    End Class

    ''' <summary>
    ''' Returns True only for Nothing or an empty string, so an observation made only of spaces
    ''' still counts as present.
    ''' </summary>
    Public Shared Function EscondeObservacoes(obs As String) As Boolean
        Return String.IsNullOrEmpty(obs)
    End Function

    ''' <summary>
    ''' Each instance is one bar. FieldName picks its X-axis category, SerieName picks its series
    ''' and legend entry, and TotalField gives its height.
    ''' </summary>
    Public Class Dados
        Public Property FieldName As String
        Public Property SerieName As String
        Public Property TotalField As Double
    End Class

    Private Sub graficoBarras(graph As Telerik.Reporting.Graph, lDados As List(Of Dados), label As String)
        ' With no rows the chart gets only its NoDataMessage, and no data source or series.
        graph.NoDataMessage = "Sem dados a apresentar"
        If lDados Is Nothing OrElse lDados.Count = 0 Then
            Exit Sub
        End If
        ' A blank or whitespace-only legend falls back to the default axis title.
        If String.IsNullOrWhiteSpace(label) Then
            label = "N.º atividades"
        End If

        Dim table As New System.Data.DataTable()
        table.Columns.Add("FieldName", GetType(String))
        table.Columns.Add("SerieName", GetType(String))
        ' The column is Decimal, so each Double TotalField is converted to Decimal when its row is
        ' added.
        table.Columns.Add("TotalField", GetType(Decimal))
        For Each d As Dados In lDados
            table.Rows.Add(d.FieldName, d.SerieName, d.TotalField)
        Next
        graph.DataSource = table

        ' Rows that share a FieldName form one category. For example, rows ("Q1","A",3),
        ' ("Q1","B",5) and ("Q2","A",2) give categories Q1 and Q2 and series A and B, with the A
        ' and B bars side by side under Q1.
        Dim categoryGroup1 As New Telerik.Reporting.GraphGroup
        categoryGroup1.Name = "categoryGroup1"
        categoryGroup1.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.FieldName"))
        graph.CategoryGroups.Add(categoryGroup1)

        Dim seriesGroup1 As New Telerik.Reporting.GraphGroup
        seriesGroup1.Name = "seriesGroup1"
        seriesGroup1.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.SerieName"))
        graph.SeriesGroups.Add(seriesGroup1)

        Dim xAxis1 As New Telerik.Reporting.GraphAxis()
        xAxis1.Name = "GraphAxis1"
        xAxis1.Scale = New Telerik.Reporting.CategoryScale()
        xAxis1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle

        Dim yAxis1 As New Telerik.Reporting.GraphAxis()
        yAxis1.Name = "GraphAxis2"
        yAxis1.Title = label
        ' Fixing the minimum at 0 makes every bar start from zero, even when all the values are
        ' large.
        yAxis1.Scale = New Telerik.Reporting.NumericalScale() With {.Minimum = 0}

        Dim chartCoordinateSystem1 As New Telerik.Reporting.CartesianCoordinateSystem()
        chartCoordinateSystem1.Name = "cartesianCoordinateSystem1"
        chartCoordinateSystem1.XAxis = xAxis1
        chartCoordinateSystem1.YAxis = yAxis1
        graph.CoordinateSystems.Add(chartCoordinateSystem1)

        Dim series As New Telerik.Reporting.BarSeries()
        series.CategoryGroup = categoryGroup1
        series.CoordinateSystem = chartCoordinateSystem1
        series.SeriesGroup = seriesGroup1
        ' A null TotalField is plotted as 0 instead of leaving a gap.
        series.Y = "=IsNull(Fields.TotalField, 0)"
        series.LegendItem.Value = "=Fields.SerieName"
        graph.Series.Add(series)


        Dim palette1 = New Telerik.Reporting.Drawing.ColorPalette()
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#8C9DAA"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#035E7B"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#D3D3D3"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#1752A5"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#CCE3DE"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#190B5E"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#6DA3C6"))
        palette1.AddColors(System.Drawing.ColorTranslator.FromHtml("#18314F"))

        ' This targets the first series of the graph, which is the one added above when the graph
        ' had none before.
        graph.Series(0).ColorPalette = palette1


    End Sub

End Class
