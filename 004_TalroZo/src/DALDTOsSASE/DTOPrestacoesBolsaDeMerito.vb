' Holds three instalment amounts, P1, P2 and P3, together with the school year they belong to.
Namespace DALDTOsSASE
Public Class DTOPrestacoesBolsaDeMerito
    Public Property P1 As Double
    Public Property P2 As Double
    Public Property P3 As Double
    Public Property AnoLetivo As Int32

    Public Sub New(ByVal p1 As Double, ByVal p2 As Double, ByVal p3 As Double, ByVal anoLetivo As int32)
        Me.P1 = p1
        Me.P2 = p2
        Me.P3 = p3
        Me.AnoLetivo = anoLetivo
    End Sub
End Class
End Namespace
