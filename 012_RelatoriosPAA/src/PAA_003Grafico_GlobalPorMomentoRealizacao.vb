' Builds two charts in a Telerik report from lists the caller passes in: a bar chart of values per
' category and series, and a pie chart drawn as bars stacked to 100% on a polar coordinate system.
' SetFormula is the entry point. It fills Graph1 and Graph8 first, then sets the whole formula
' object as the report's data source so the report's bindings can read its text properties. Each
' chart method copies its Dados list into a DataTable whose column names match the field names
' used in the chart expressions. Both charts use the same eight-colour palette.
Imports System.Data
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports System.Drawing

Partial Public Class PAA_003Grafico_GlobalPorMomentoRealizacao
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' Holds both chart data sets and the report text. A blank graficoPorMomentoRealizacaoLegenda
    ''' falls back to a default y-axis title in graficoBarras.
    ''' </summary>
    Public Class formula
        Public Property graficoPorMomentoRealizacao As List(Of Dados)
        Public Property graficoPorMomentoRealizacaoLegenda As String
        Public Property graficoCircularGlobal As List(Of Dados)

        ' Titulos
        Public Property SubTituloPrimeiroGrafico As String
        Public Property SubTituloSegundoGrafico As String
        Public Property ObservacoesGraficoPorMomentoRealizacao As String
        Public Property ObservacoesGraficoCircularGlobal As String
    End Class

    ''' <summary>
    ''' One chart data point. In the bar chart FieldName is the category, SerieName is the series
    ''' and TotalField is the bar height. In the pie chart FieldName names the slice.
    ''' </summary>
    Public Class Dados
        Public Property FieldName As String
        Public Property SerieName As String
        Public Property TotalField As Double
    End Class

    Dim cores As New List(Of Color)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each chart method appends groups, a coordinate system and a series to its graph, so this
    ''' expects a single call per report instance.
    ''' </summary>
    Public Sub SetFormula(formula As formula)
        graficoBarras(Me.Graph1, formula.graficoPorMomentoRealizacao, formula.graficoPorMomentoRealizacaoLegenda)
        graficoQueijo(Me.Graph8, formula.graficoCircularGlobal)

        Me.DataSource = formula
    End Sub

    ''' <summary>
    ''' Returns True only for Nothing or an empty string. A string of spaces returns False, so those
    ''' observations are not treated as empty.
    ''' </summary>
    Public Shared Function EscondeObservacoes(ByVal obs As String) As Boolean
        Return String.IsNullOrEmpty(obs)
    End Function

    Private Sub graficoBarras(graph As Telerik.Reporting.Graph, lDados As List(Of Dados), label As String)
        ' Set before the empty check, so an empty or missing list still shows this message.
        graph.NoDataMessage = "Sem dados a apresentar"
        If lDados Is Nothing OrElse lDados.Count = 0 Then
            Return
        End If

        ' Whitespace-only labels are replaced too, not just empty ones.
        If String.IsNullOrWhiteSpace(label) Then
            label = "N.º atividades"
        End If

        ' Create  and fill our datatable
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("FieldName", GetType(String))
        dt.Columns.Add("SerieName", GetType(String))
        ' The column is Decimal while Dados.TotalField is Double, so each value is converted when
        ' the row is added.
        dt.Columns.Add("TotalField", GetType(Decimal))

        For Each dado In lDados
            dt.Rows.Add(dado.FieldName, dado.SerieName, dado.TotalField)
        Next

        graph.DataSource = dt

        ' Format grouping and sorting on the series and categories

        Dim categoryGroup1 As GraphGroup = New GraphGroup()
        categoryGroup1.Name = "categoryGroup1"
        categoryGroup1.Groupings.Add(New Grouping("=Fields.FieldName"))
        ' Sorting is on the text value, so categories named "10" and "2" appear as "10" before
        ' "2".
        categoryGroup1.Sortings.Add(New Sorting("=Fields.FieldName", SortDirection.Asc))
        graph.CategoryGroups.Add(categoryGroup1)

        Dim seriesGroup1 As GraphGroup = New GraphGroup()
        seriesGroup1.Name = "seriesGroup1"
        seriesGroup1.Groupings.Add(New Grouping("=Fields.SerieName"))
        graph.SeriesGroups.Add(seriesGroup1)

        Dim xAxis As GraphAxis = New GraphAxis()
        xAxis.Name = "GraphAxis1"
        xAxis.Scale = New CategoryScale()
        xAxis.Style.VerticalAlign = VerticalAlign.Middle

        Dim yAxis As GraphAxis = New GraphAxis()
        yAxis.Name = "GraphAxis2"
        ' Fixing the minimum at 0 keeps bars anchored at zero instead of at the smallest value.
        yAxis.Scale = New Telerik.Reporting.NumericalScale() With {.Minimum = 0}
        yAxis.Title = label

        Dim cartesianCoordinateSystem1 As Telerik.Reporting.CartesianCoordinateSystem = New Telerik.Reporting.CartesianCoordinateSystem()
        cartesianCoordinateSystem1.Name = "cartesianCoordinateSystem1"
        cartesianCoordinateSystem1.XAxis = xAxis
        cartesianCoordinateSystem1.YAxis = yAxis

        graph.CoordinateSystems.Add(cartesianCoordinateSystem1)

        ' Initialize the BarSeries
        Dim barSeries1 As New Telerik.Reporting.BarSeries()
        barSeries1.CategoryGroup = categoryGroup1
        barSeries1.CoordinateSystem = cartesianCoordinateSystem1
        barSeries1.SeriesGroup = seriesGroup1
        ' A null TotalField is plotted as zero height instead of being dropped.
        barSeries1.Y = "=IsNull(Fields.TotalField, 0)"

        barSeries1.LegendItem.Value = "=Fields.SerieName"
        graph.Series.Add(barSeries1)


        ' Create color palette

        Dim spectrumPalette As ColorPalette = New ColorPalette()
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#8C9DAA"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#035E7B"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#D3D3D3"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#1752A5"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#CCE3DE"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#190B5E"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#6DA3C6"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#18314F"))

        ' Series(0) is the bar series added above when the graph starts with no series. Each
        ' SerieName group takes its colour from this palette.
        graph.Series(0).ColorPalette = spectrumPalette
        Return
    End Sub

    ''' <summary>
    ''' Builds a pie chart. One category holds every row, each FieldName becomes its own stacked
    ''' segment, and the Stacked100 arrangement on a polar system turns those segments into slices
    ''' of a full circle.
    ''' </summary>
    Private Sub graficoQueijo(graph As Telerik.Reporting.Graph, lDados As List(Of Dados))
        If lDados Is Nothing OrElse lDados.Count = 0 Then
            Return
        End If

        ' Create  and fill our datatable
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("FieldName", GetType(String))
        dt.Columns.Add("SerieName", GetType(String))
        dt.Columns.Add("TotalField", GetType(Decimal))

        For Each dado In lDados
            ' SerieName is copied but no expression in this chart reads it.
            dt.Rows.Add(dado.FieldName, dado.SerieName, dado.TotalField)
        Next

        graph.DataSource = dt

        ' Format grouping and sorting on the series and categories

        Dim categoryGroup1 As GraphGroup = New GraphGroup()
        categoryGroup1.Name = "categoryGroup1"
        ' With no Groupings, all rows fall into a single category, which gives a single ring.
        graph.CategoryGroups.Add(categoryGroup1)

        Dim seriesGroup1 As GraphGroup = New GraphGroup()
        seriesGroup1.Name = "seriesGroup1"
        seriesGroup1.Groupings.Add(New Grouping("=Fields.FieldName"))
        ' Slices are ordered by FieldName text, which also sets which palette colour each slice
        ' gets.
        seriesGroup1.Sortings.Add(New Sorting("=Fields.FieldName", SortDirection.Asc))
        graph.SeriesGroups.Add(seriesGroup1)

        Dim xAxis As GraphAxis = New GraphAxis()
        xAxis.Name = "GraphAxis1"
        xAxis.Scale = New CategoryScale()

        Dim yAxis As GraphAxis = New GraphAxis()
        yAxis.Name = "GraphAxis2"
        yAxis.Scale = New Telerik.Reporting.NumericalScale() With {.MinorStep = 0.001}

        Dim cartesianCoordinateSystem1 As Telerik.Reporting.PolarCoordinateSystem = New Telerik.Reporting.PolarCoordinateSystem()
        cartesianCoordinateSystem1.Name = "cartesianCoordinateSystem1"
        cartesianCoordinateSystem1.RadialAxis = xAxis
        ' With no spacing slots, the single category's bar fills the whole radius without padding.
        cartesianCoordinateSystem1.RadialAxis.Scale.SpacingSlotCount = 0
        cartesianCoordinateSystem1.RadialAxis.Style.Visible = False
        ' The angular axis carries the stacked percentages. For example, totals of 30 and 10
        ' become 75% and 25%, which are 270° and 90° of the circle.
        cartesianCoordinateSystem1.AngularAxis = yAxis
        cartesianCoordinateSystem1.AngularAxis.Style.Visible = False
        graph.CoordinateSystems.Add(cartesianCoordinateSystem1)

        ' Initialize the BarSeries
        Dim barSeries1 As New Telerik.Reporting.BarSeries() With {
            .CategoryGroup = categoryGroup1,
            .CoordinateSystem = cartesianCoordinateSystem1,
            .SeriesGroup = seriesGroup1,
            .X = "=sum(Fields.TotalField)",
            .ArrangeMode = GraphSeriesArrangeMode.Stacked100,
            .DataPointLabelOffset = New Unit(20)
        }

        ' One legend entry per FieldName, matching the slice grouping.
        barSeries1.LegendItem.Value = "=Fields.FieldName"
        ' The slice label shows the total, not the percentage.
        barSeries1.DataPointLabel = "=sum(Fields.TotalField)"
        graph.Series.Add(barSeries1)

        ' Create color palette

        Dim spectrumPalette As ColorPalette = New ColorPalette()
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#8C9DAA"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#035E7B"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#D3D3D3"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#1752A5"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#CCE3DE"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#190B5E"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#6DA3C6"))
        spectrumPalette.AddColors(ColorTranslator.FromHtml("#18314F"))

        ' This palette matches the bar chart's, so the same colour order applies to the slices.
        graph.Series(0).ColorPalette = spectrumPalette
    End Sub
End Class
