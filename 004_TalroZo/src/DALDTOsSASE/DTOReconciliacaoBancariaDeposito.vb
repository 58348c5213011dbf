' Holds one deposit line of a bank reconciliation: its own key, the reconciliation key, the
' Deposito text and the amount as a Double.
Namespace DALDTOsSASE
Public Class DTOReconciliacaoBancariaDeposito

    Public Sub New(ByVal pkReconciliacaoBancariaDeposito As Integer, ByVal fkReconciliacaoBancaria As Integer, ByVal deposito As String, ByVal valor As Double)
        _PK_ReconciliacaoBancariaDeposito = pkReconciliacaoBancariaDeposito
        _FK_ReconciliacaoBancaria = fkReconciliacaoBancaria
        _Deposito = deposito
        _Valor = valor
    End Sub

    Property PK_ReconciliacaoBancariaDeposito As Integer
    Property FK_ReconciliacaoBancaria As Integer
    Property Deposito As String
    Property Valor As Double
End Class
End Namespace
