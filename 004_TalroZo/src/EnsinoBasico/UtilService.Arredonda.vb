Namespace EnsinoBasico
''' <summary>Rounding with the choice the payroll's callers pass.</summary>
Partial Public Class UtilService

    ''' <summary>
    ''' Rounds to the places given, half away from zero; ArredondaParaCima rounds any remainder up instead
    ''' (every caller passes False, the plain rounding).
    ''' </summary>
    Public Overloads Shared Function Arredonda(ByVal Valor As Double, ByVal CasasDecimais As Integer, ByVal ArredondaParaCima As Boolean) As Double
        If Not ArredondaParaCima Then Return Math.Round(Valor, CasasDecimais, MidpointRounding.AwayFromZero)
        Dim F As Double = Math.Pow(10, CasasDecimais)
        Return Math.Ceiling(Valor * F) / F
    End Function

End Class
End Namespace
