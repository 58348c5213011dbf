' Stores two integer totals, absences awaiting dispatch and absences awaiting registration, set
' through the two-argument constructor or assigned after empty construction.
Namespace Pessoal
Public Class NotificacoesDiretor
    Public Property TotalFaltasPorDespachar As Integer
    Public Property TotalFaltasPorRegistar As Integer


    Public Sub New()

    End Sub
    Public Sub New(TotalFaltasPorDespachar As Integer, TotalFaltasPorRegistar As Integer)
        Me.TotalFaltasPorDespachar = TotalFaltasPorDespachar
        Me.TotalFaltasPorRegistar = TotalFaltasPorRegistar
    End Sub

End Class
End Namespace
