Public NotInheritable Class Utils

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Whether a grade holds nothing: Nothing, blank, "--" or the loaders' "empty" marker.
    ''' </summary>
    Public Shared Function ISEmptyRate(rate As String) As Boolean
        If rate Is Nothing Then Return True
        Dim value = rate.Trim()
        Return value = "" OrElse value = "--" OrElse String.Equals(value, "empty", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>A grade as a number, or Nothing when it is empty or not numeric ("14,5" and "14.5" both read 14.5).</summary>
    Public Shared Function RateToDouble(rate As String) As Double?
        If ISEmptyRate(rate) Then Return Nothing
        Dim value As Double
        If Double.TryParse(rate.Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then Return value
        Return Nothing
    End Function

End Class
