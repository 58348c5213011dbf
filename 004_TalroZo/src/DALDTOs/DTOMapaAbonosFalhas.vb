' Holds totals per IDFuncionario as Double properties. None is computed from the others here, so a
' value such as TotalReceber must be set by the caller.
Namespace DALDTOs

    Public Class DTOMapaAbonosFalhas

        Property IDFuncionario As Integer
        Property Nome As String
        Property Total1 As Double
        Property Total2 As Double
        Property TotalAbonos As Double
        Property TotalDescontos As Double
        Property TotalReceber As Double
        Property TotalReceberDif As Double
        Property ValorDescontos As Double
        Property TotalADSE As Double
        Property TotalIRS As Double
        Property TotalSS As Double

    End Class

End Namespace
