''' <summary>
''' The charts of the basic levels.
''' </summary>
Public Class GraficosBasico

    ''' <summary>
    ''' The grades given in a year, each its own band, in the order the charts show them: the
    ''' numeric grades from the lowest, then the qualitative ones in the order of the school's
    ''' qualitative scale (DataWareHouseLoader.GetOrdemAvaliacaoQualitativa), then any other text.
    ''' </summary>
    Public Shared Function OrderAvaliacoesDictionary(notas As List(Of String), ano As Integer) As Dictionary(Of String, List(Of String))
        Dim distintas = notas.Where(Function(n) Not String.IsNullOrWhiteSpace(n)).Select(Function(n) n.Trim()).Distinct().ToList()
        Dim numero As Double
        Dim numericas = distintas.Where(Function(n) Double.TryParse(n.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numero)) _
                                 .OrderBy(Function(n) Double.Parse(n.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)).ToList()
        Dim outras = distintas.Except(numericas).ToList()
        If outras.Any() Then
            Dim ordem As Dictionary(Of String, Integer) = DataWareHouseV2.DataWareHouseLoaderV2.GetOrdemAvaliacaoQualitativa()
            outras = outras.OrderBy(Function(n) If(ordem.ContainsKey(n), ordem(n), Integer.MaxValue)).ThenBy(Function(n) n).ToList()
        End If
        Return numericas.Concat(outras).ToDictionary(Function(n) n, Function(n) New List(Of String) From {n})
    End Function

End Class
