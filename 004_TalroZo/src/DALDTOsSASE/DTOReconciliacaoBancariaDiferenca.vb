' Holds one difference line of a bank reconciliation: two keys, a description, difference and
' cancellation dates kept as text, a Boolean Tipo and an amount.
Namespace DALDTOsSASE
Public Class DTOReconciliacaoBancariaDiferenca

    Public Sub New(ByVal idReconciliacaoBancariaDiferenca As Integer, ByVal idReconciliacaoBancaria As Integer, ByVal diferenca As String, ByVal dataDiferenca As String, ByVal dataAnulacaoDiferenca As String, ByVal tipo As Boolean, valor As Double)
        _PK_ReconciliacaoBancariaDiferenca = idReconciliacaoBancariaDiferenca
        _FK_ReconciliacaoBancaria = idReconciliacaoBancaria
        _Diferenca = diferenca
        _DataDiferenca = dataDiferenca
        _DataAnulacaoDiferenca = dataAnulacaoDiferenca
        _Tipo = tipo
        _Valor = valor
    End Sub

    Property PK_ReconciliacaoBancariaDiferenca As Integer
    Property FK_ReconciliacaoBancaria As Integer
    Property Diferenca As String
    Property DataDiferenca As String
    Property DataAnulacaoDiferenca As String
    Property Tipo As Boolean
    ''' <summary>
    ''' Read-only sign text derived from Tipo, where True gives "+" and False gives "-". Valor is
    ''' never negated here, so Tipo False with Valor 12.5 still stores 12.5.
    ''' </summary>
    Public ReadOnly Property TipoTexto As String
        Get
            Return If(_Tipo, "+", "-")
        End Get
    End Property
    Property Valor As Double

End Class
End Namespace
