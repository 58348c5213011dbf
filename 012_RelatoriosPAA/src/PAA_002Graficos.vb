' Fills a Telerik report with two charts: a horizontal bar chart for the calendarização data and a
' pie-style chart for the público-alvo data. The caller creates the report, optionally with a
' plano-turma footer, and then calls SetFormula with a formula object. For each chart, SetFormula
' either builds it from its list of Dados or, when the list is empty and its observations text is
' empty, collapses the matching group header. Each chart builder copies the Dados into a
' three-column DataTable and then wires up groups, axes, a series and a fixed eight-colour
' palette. Last, SetFormula makes the formula the report's data source.
Imports System.Drawing
Imports System.Data
Imports System.Linq
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

Partial Public Class PAA_002Graficos
    Inherits Telerik.Reporting.Report
    ''' <summary>
    ''' variável cores do tipo <seealso cref="System.Drawing.Color"/>
    ''' </summary>
    ''' <remarks></remarks>
    Private cores As New List(Of System.Drawing.Color)

    ''' <summary>
    ''' The footer is replaced only when isPlanoTurma is True and dados is supplied; in every other
    ''' case the footer from InitializeComponent stays as it is.
    ''' </summary>
    Sub New(Optional ByVal isPlanoTurma As Boolean = False, Optional dados As Classes.Construtor = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        If isPlanoTurma AndAlso dados IsNot Nothing Then
            Utils.setFooterPlanoTurma(Me.pageFooterSection1, dados)
        End If
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub SetFormula(formula As formula)
        ' A chart is built only for a non-null, non-empty list. If the list is empty and the
        ' observations text is null or empty, the header section is hidden and its height is set
        ' to zero. If the list is empty but observations text exists, the header stays visible.
        If formula.graficoCalendarizacao IsNot Nothing AndAlso formula.graficoCalendarizacao.Any Then
            graficoBarras(Me.Graph1, formula.graficoCalendarizacao, formula.graficoCalendarizacaoLegenda)
        ElseIf formula.EscondeObservacoesCalendarizacao Then
            Me.groupHeaderSection.Visible = False
            Me.groupHeaderSection.Height = New Unit(0)
        End If
        If formula.graficoCircularPublicoAlvo IsNot Nothing AndAlso formula.graficoCircularPublicoAlvo.Any Then
            graficoQueijo(Me.Graph8, formula.graficoCircularPublicoAlvo)
        ElseIf formula.EscondeObservacoesCircularPublicoAlvo Then
            Me.groupHeaderSection1.Visible = False
            Me.groupHeaderSection1.Height = New Unit(0)
        End If

        ' This is assigned after both charts are configured, so report expressions are evaluated
        ' against the formula's properties.
        Me.DataSource = formula
    End Sub

    ''' <summary>
    ''' Builds a bar chart with the categories on the Y axis and the numeric values on the X axis,
    ''' so the bars run horizontally. The label becomes the title of the value axis.
    ''' </summary>
    Private Sub graficoBarras(graph As Telerik.Reporting.Graph, lDados As List(Of Dados), label As String)
        If lDados Is Nothing OrElse Not lDados.Any Then Return

        ' A null, empty or whitespace label falls back to the default count title.
        If String.IsNullOrWhiteSpace(label) Then label = "N.º atividades"

        Dim t As New DataTable
        t.Columns.Add("FieldName", GetType(String))
        t.Columns.Add("SerieName", GetType(String))
        t.Columns.Add("TotalField", GetType(Decimal))

        ' Add rows.
        For Each item As Dados In lDados.OrderBy(Function(x) x.FieldName)
            t.Rows.Add(item.FieldName, item.SerieName, item.TotalField)
        Next item


        ' Set the data source and name of the graph.
        graph.DataSource = t
        ' Rows are grouped by distinct FieldName, and each group becomes one category slot on the
        ' Y axis.
        Dim categoryGroup1 As New Telerik.Reporting.GraphGroup()
        categoryGroup1.Name = "categoryGroup1"
        categoryGroup1.Groupings.Add(New Grouping("=Fields.FieldName"))
        categoryGroup1.Sortings.Add(New Sorting("=Fields.FieldName", SortDirection.Asc))

        ' Add the category group to the category groups of the chart.
        graph.CategoryGroups.Add(categoryGroup1)

        ' Define the series group and add it to the series groups of the chart.
        Dim seriesGroup1 As New Telerik.Reporting.GraphGroup()
        seriesGroup1.Name = "seriesGroup1"
        ' Each distinct SerieName becomes a separate series instance, sorted ascending, so several
        ' series can share one category.
        seriesGroup1.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.SerieName"))
        seriesGroup1.Sortings.Add(New Sorting("=Fields.SerieName", SortDirection.Asc))
        graph.SeriesGroups.Add(seriesGroup1)

        ' Define the coordinate system.
        Dim cartesianCoordinateSystem1 As New CartesianCoordinateSystem()
        cartesianCoordinateSystem1.Name = "cartesianCoordinateSystem1"

        ' Define the chart axes.
        Dim axisY As New GraphAxis()
        axisY.Name = "GraphAxis1"
        ' The category scale sits on the Y axis and the numerical scale on the X axis, which gives
        ' the horizontal layout. A minimum of 0 makes the bars start at zero; for example, totals
        ' of 3 and 7 are drawn from 0 rather than from 3.
        axisY.Scale = New CategoryScale()
        axisY.Style.VerticalAlign = VerticalAlign.Middle

        Dim axisX As New GraphAxis()
        axisX.Name = "GraphAxis2"
        axisX.Scale = New NumericalScale() With {.Minimum = 0}
        axisX.Title = label

        ' Set the axes for the coordinate system.
        cartesianCoordinateSystem1.XAxis = axisX
        cartesianCoordinateSystem1.YAxis = axisY

        ' Add the coordinate system to the chart.
        graph.CoordinateSystems.Add(cartesianCoordinateSystem1)

        ' Define series.
        Dim series1 As New BarSeries()
        series1.CategoryGroup = categoryGroup1
        series1.CoordinateSystem = cartesianCoordinateSystem1
        series1.SeriesGroup = seriesGroup1
        ' A null TotalField is plotted as 0 instead of leaving a gap.
        series1.X = "=IsNull(Fields.TotalField, 0)"

        ' Add the series to the graph.
        graph.Series.Add(series1)
        graph.NoDataMessage = "Sem dados a apresentar"
        ' Hides the legend entry of every series in the graph; the only series added here is
        ' series1.
        For i As Integer = 0 To (graph.Series.Count - 1)
            graph.Series(i).LegendItem.Style.Visible = False
        Next

        ' Set ColorPalette of the series.
        Dim _colors As New ColorPalette
        ' Eight colours are registered in a fixed order and applied to the first series in the
        ' graph.
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#8C9DAA")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#035E7B")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#D3D3D3")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#1752A5")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#CCE3DE")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#190B5E")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#6DA3C6")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#18314F")})

        graph.Series(0).ColorPalette = _colors


    End Sub
    ''' <summary>
    ''' Draws a pie chart as a BarSeries on a polar coordinate system, using Stacked100 mode. Each
    ''' distinct FieldName becomes one slice, and SerieName is not used for grouping.
    ''' </summary>
    Private Sub graficoQueijo(graph As Telerik.Reporting.Graph, lDados As List(Of Dados))
        If lDados Is Nothing OrElse Not lDados.Any Then Return

        Dim t As New System.Data.DataTable
        t.Columns.Add("FieldName", GetType(String))
        t.Columns.Add("SerieName", GetType(String))
        t.Columns.Add("TotalField", GetType(Decimal))

        ' Add rows.
        For Each item As Dados In lDados
            t.Rows.Add(item.FieldName, item.SerieName, item.TotalField)
        Next item


        ' Set the data source and name of the graph.
        graph.DataSource = t
        ' This group has no grouping expression, so all rows fall into one category and together
        ' fill one full circle.
        Dim categoryGroup1 As New Telerik.Reporting.GraphGroup()
        categoryGroup1.Name = "categoryGroup1"
        graph.CategoryGroups.Add(categoryGroup1)

        ' Define the series group and add it to the series groups of the chart.
        Dim seriesGroup1 As New Telerik.Reporting.GraphGroup()
        seriesGroup1.Name = "seriesGroup1"
        ' One series per distinct FieldName, sorted ascending, so each FieldName becomes one slice
        ' in that order.
        seriesGroup1.Groupings.Add(New Telerik.Reporting.Grouping("=Fields.FieldName"))
        seriesGroup1.Sortings.Add(New Sorting("=Fields.FieldName", SortDirection.Asc))
        graph.SeriesGroups.Add(seriesGroup1)

        ' Define the coordinate system.
        Dim cartesianCoordinateSystem1 As New Telerik.Reporting.PolarCoordinateSystem()
        cartesianCoordinateSystem1.Name = "cartesianCoordinateSystem1"

        ' Define the chart axes.
        Dim axisY As New Telerik.Reporting.GraphAxis()
        axisY.Name = "GraphAxis1"
        axisY.Scale = New Telerik.Reporting.CategoryScale()
        Dim axisX As New Telerik.Reporting.GraphAxis()
        axisX.Name = "GraphAxis2"
        axisX.Scale = New Telerik.Reporting.NumericalScale() With {.MinorStep = 0.001}

        ' Set the axes for the coordinate system.
        cartesianCoordinateSystem1.RadialAxis = axisY
        cartesianCoordinateSystem1.RadialAxis.Scale.SpacingSlotCount = 0 'para não cortar os dados
        cartesianCoordinateSystem1.RadialAxis.Style.Visible = False
        ' The numeric scale on the angular axis makes each slice's angle proportional to its
        ' value. Both axes are hidden, so only the slices and labels appear.
        cartesianCoordinateSystem1.AngularAxis = axisX 'Circular
        cartesianCoordinateSystem1.AngularAxis.Style.Visible = False

        ' Add the coordinate system to the chart.
        graph.CoordinateSystems.Add(cartesianCoordinateSystem1)

        ' Define series.
        Dim series1 As New Telerik.Reporting.BarSeries()
        series1.CategoryGroup = categoryGroup1
        series1.CoordinateSystem = cartesianCoordinateSystem1
        series1.SeriesGroup = seriesGroup1
        ' TotalField is summed per FieldName, and Stacked100 turns the sums into shares of the
        ' circle. For example, sums of 30 and 10 give slices of 75% and 25% (270° and 90°).
        series1.X = "=sum(Fields.TotalField)"
        series1.ArrangeMode = GraphSeriesArrangeMode.Stacked100
        ' Each slice's legend entry shows its FieldName.
        series1.LegendItem.Value = "=Fields.FieldName"
        ' Labels show the raw sums, 30 and 10 in the example above, not percentages.
        series1.DataPointLabel = "=sum(Fields.TotalField)"

        ' Add the series to the graph.
        graph.Series.Add(series1)

        ' Set ColorPalette of the series.
        'cores
        Dim _colors As New ColorPalette
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#8C9DAA")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#035E7B")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#D3D3D3")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#1752A5")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#CCE3DE")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#190B5E")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#6DA3C6")})
        _colors.AddColors(New System.Drawing.Color() {ColorTranslator.FromHtml("#18314F")})

        graph.Series(0).ColorPalette = _colors


    End Sub

    ''' <summary>
    ''' Carries the input for SetFormula. This class's code reads only the two chart lists, the
    ''' calendar legend and the two observation texts; every other property reaches the report only
    ''' through DataSource.
    ''' </summary>
    Public Class formula
        Public Property graficoCalendarizacao As List(Of Dados)
        Public Property graficoCalendarizacaoLegenda As String

        Public Property graficoCircularPublicoAlvo As List(Of Dados)

        Public Property graficoCalendarizacaoSubLegenda As String
        Public Property graficoCircularPublicoAlvoSubLegenda As String
        Public Property ObservacoesGraficoCalendarizacao As String
        Public Property ObservacoesGraficoCircularPublicoAlvo As String

        ReadOnly Property EscondeObservacoesCalendarizacao As Boolean
            Get
                ' True only for null or empty text, so an observations text made only of spaces
                ' still keeps the header visible.
                Return String.IsNullOrEmpty(Me.ObservacoesGraficoCalendarizacao)
            End Get
        End Property
        ReadOnly Property EscondeObservacoesCircularPublicoAlvo As Boolean
            Get
                Return String.IsNullOrEmpty(Me.ObservacoesGraficoCircularPublicoAlvo)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one data point. FieldName is the bar category or pie slice, SerieName selects the bar
    ''' series, and TotalField is the plotted value, which is stored in a Decimal table column.
    ''' </summary>
    Public Class Dados
        Public Property FieldName As String
        Public Property SerieName As String
        Public Property TotalField As Double
    End Class

End Class
