Imports System.Data

Public Class GraficosTests
    ''' <summary>
    ''' Each item becomes a row named by its text, in series "S", with a total of 2.
    ''' </summary>
    Private Shared Function Dados(ParamArray itens As Object()) As List(Of PAA_002Graficos.Dados)
        Return itens.Select(Function(x) New PAA_002Graficos.Dados With {.FieldName = CStr(x), .SerieName = "S", .TotalField = 2}).ToList()
    End Function

    <Fact>
    Public Sub Builds_the_calendar_bars_and_the_audience_pie()
        Dim r As New PAA_002Graficos()
        Dim f As New PAA_002Graficos.formula With {
            .graficoCalendarizacao = Dados("Out", "Dez", "Nov"), .graficoCalendarizacaoLegenda = "Atividades",
            .graficoCircularPublicoAlvo = Dados("Alunos", "Pais")}
        r.SetFormula(f)

        Dim meses = DirectCast(r.Graph1.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(x) x("FieldName")).ToArray()
        ' The months come out in text order, Dez, Nov, Out, which is neither the order given nor
        ' the calendar order.
        Assert.Equal({"Dez", "Nov", "Out"}, meses)
        Dim barras = DirectCast(r.Graph1.Series.Single().CoordinateSystem, CartesianCoordinateSystem)
        ' These bars put the legend on the X axis.
        Assert.Equal("Atividades", barras.XAxis.Title)
        Dim fatia = DirectCast(r.Graph8.Series.Single(), BarSeries)
        Assert.IsType(Of PolarCoordinateSystem)(fatia.CoordinateSystem)
        ' Stacked100 on a polar system draws each row as its share of the whole, and both audience
        ' rows are kept.
        Assert.Equal(GraphSeriesArrangeMode.Stacked100, fatia.ArrangeMode)
        Assert.Equal(2, DirectCast(r.Graph8.DataSource, DataTable).Rows.Count)
        Assert.Same(f, r.DataSource)
    End Sub

    <Fact>
    Public Sub A_blank_legend_falls_back_to_the_count_of_activities()
        Dim r As New PAA_002Graficos()
        r.SetFormula(New PAA_002Graficos.formula With {.graficoCalendarizacao = Dados("Out")})
        ' A blank legend titles the axis "N.º atividades".
        Assert.Equal("N.º atividades", DirectCast(r.Graph1.Series.Single().CoordinateSystem, CartesianCoordinateSystem).XAxis.Title)
    End Sub

    <Fact>
    Public Sub A_chart_without_data_is_hidden_unless_it_has_notes()
        Dim r As New PAA_002Graficos()
        r.SetFormula(New PAA_002Graficos.formula With {.graficoCalendarizacao = New List(Of PAA_002Graficos.Dados),
                                                       .ObservacoesGraficoCircularPublicoAlvo = "Nota"})
        ' An empty calendar list hides its section and sets its height to 0, while the audience
        ' section stays visible because of its note, even though its chart has no series.
        Assert.False(r.groupHeaderSection.Visible)
        Assert.Equal(0, r.groupHeaderSection.Height.Value)
        Assert.True(r.groupHeaderSection1.Visible)
        Assert.Empty(r.Graph8.Series)
    End Sub
End Class
