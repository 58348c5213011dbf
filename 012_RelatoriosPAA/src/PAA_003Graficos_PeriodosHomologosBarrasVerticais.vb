' Builds a grouped vertical bar chart from a list of category/series/value rows and binds report
' text to the same object. The caller fills a formula and passes it to SetFormula. SetFormula
' configures Graph8 through graficoBarras, then sets the formula as the report's DataSource. The
' Titulo, SubTitulo and Observacoes values are not read here and reach the report only through
' that DataSource.
Imports Telerik.Reporting.Drawing
Imports System.Data

Partial Public Class PAA_003Graficos_PeriodosHomologosBarrasVerticais


    Private cores As List(Of Color) = New List(Of Color)

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Class formula
        Public Property graficoAtividadesPrevistas As List(Of Dados)
        Public Property graficoAtividadesPrevistasLegenda As String

        Public Property Titulo As String
        Public Property SubTitulo As String
        Public Property Observacoes As String

    End Class

    ''' <summary>
    ''' Each item describes one bar. FieldName picks its category on the horizontal axis, SerieName
    ''' picks its series and legend entry, and TotalField gives its height.
    ''' </summary>
    Public Class Dados
        Public Property FieldName As String

        Public Property SerieName As String

        Public Property TotalField As Double
    End Class

    ''' <summary>
    ''' Graph8 is configured from the chart list before the report DataSource is assigned.
    ''' </summary>
    Public Sub SetFormula(ByVal formula As formula)
        graficoBarras(Me.Graph8, formula.graficoAtividadesPrevistas, formula.graficoAtividadesPrevistasLegenda)
        Me.DataSource = formula
    End Sub

    ''' <summary>
    ''' Returns True only for Nothing or an empty string, so observations made only of whitespace
    ''' still count as present.
    ''' </summary>
    Public Shared Function EscondeObservacoes(obs As String) As Boolean
        Return String.IsNullOrEmpty(obs)
    End Function

    Private Sub graficoBarras(graph As Telerik.Reporting.Graph, lDados As List(Of Dados), label As String)
        ' With no data the graph gets only its NoDataMessage, and no groups, axes or series.
        graph.NoDataMessage = "Sem dados a apresentar"
        If lDados Is Nothing OrElse lDados.Count = 0 Then Exit Sub

        ' A missing or blank legend falls back to the default axis title.
        If String.IsNullOrWhiteSpace(label) Then label = "N.º atividades"

        ' DATA SOURCE

        Dim dt = New DataTable()
        dt.Columns.Add("FieldName", GetType(String))
        dt.Columns.Add("SerieName", GetType(String))
        ' The Double TotalField values are converted into this Decimal column when each row is
        ' added.
        dt.Columns.Add("TotalField", GetType(Decimal))

        For Each value In lDados
            dt.Rows.Add(value.FieldName, value.SerieName, value.TotalField)
        Next
        graph.DataSource = dt

        ' CATEGORY GROUP

        Dim categoryGroup As New Telerik.Reporting.GraphGroup()
        categoryGroup.Name = "categoryGroup1"

        ' For example, the rows ("2023","Previstas",5) and ("2023","Realizadas",3) share the
        ' category 2023 and become two side-by-side bars.
        categoryGroup.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.FieldName"))
        graph.CategoryGroups.Add(categoryGroup)


        ' SERIES GROUP

        Dim seriesGroup As New Telerik.Reporting.GraphGroup()
        seriesGroup.Name = "seriesGroup1"
        ' Each distinct SerieName becomes its own series, so in the example above Previstas and
        ' Realizadas are drawn as separate bars.
        seriesGroup.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.SerieName"))

        graph.SeriesGroups.Add(seriesGroup)

        ' CATEGORIES AXIS

        Dim categoryAxis As New Telerik.Reporting.GraphAxis()
        categoryAxis.Name = "GraphAxis1"
        categoryAxis.Scale = New Telerik.Reporting.CategoryScale()
        categoryAxis.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle

        ' VALUES AXIS

        Dim valuesAxis As New Telerik.Reporting.GraphAxis()
        valuesAxis.Name = "GraphAxis2"
        ' The value axis starts at zero rather than at the smallest total.
        valuesAxis.Scale = New Telerik.Reporting.NumericalScale() With {.Minimum = 0}
        valuesAxis.Title = label


        ' CARTESIAN COORDINATE SYSTEM

        Dim cartesianCoordinateSystem As New Telerik.Reporting.CartesianCoordinateSystem()
        cartesianCoordinateSystem.Name = "cartesianCoordinateSystem1"
        cartesianCoordinateSystem.XAxis = categoryAxis
        cartesianCoordinateSystem.YAxis = valuesAxis
        graph.CoordinateSystems.Add(cartesianCoordinateSystem)

        ' BAR SERIES

        Dim barSeries As New Telerik.Reporting.BarSeries()
        barSeries.CategoryGroup = categoryGroup
        barSeries.CoordinateSystem = cartesianCoordinateSystem
        barSeries.SeriesGroup = seriesGroup
        ' A null cell is drawn as zero instead of leaving a gap.
        barSeries.Y = "=IsNull(Fields.TotalField, 0)"
        barSeries.LegendItem.Value = "=Fields.SerieName"

        graph.Series.Add(barSeries)


        ' Series take colours from these eight entries in the order they are added.
        Dim colorPalette As New ColorPalette()
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#8C9DAA")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#035E7B")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#D3D3D3")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#1752A5")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#CCE3DE")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#190B5E")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#6DA3C6")})
        colorPalette.AddColors(New Color() {ColorTranslator.FromHtml("#18314F")})

        graph.Series.Item(0).ColorPalette = colorPalette

    End Sub


End Class
