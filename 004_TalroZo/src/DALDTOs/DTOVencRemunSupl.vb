' Holds one supplementary pay amount tied to a salary record by IDVencimento. It has paired plain
' and R-suffixed values for totals, absences and final amounts.
Namespace DALDTOs

Public Class DTOVencRemunSupl
    Public Property Id As Integer
    Public Property IDVencimento As Integer
    Public Property Total As Double
    Public Property TotalR As Double
    Public Property Faltas As Double
    Public Property ValorFinal As Double
    Public Property FaltasR As Double
    Public Property ValorFinalR As Double
    Public Property IdFuncionario As Integer
    Public Property Ano As Integer
    Public Property MesVencimento As Integer

    Public Sub New()

    End Sub

End Class
End Namespace
