' Holds one folha de cofre movement used in bank reconciliation: the movement key, the sheet date,
' a description, the Caixa debit and credit amounts, and the movement date.
' DTOValidadorContabilidade keeps lists of these in Lista_Reconciliacao.
Namespace DALDTOsSASE
Public Class DTOReconciliacaoBancariaMovimento

    Public Sub New(ByVal FKFolhaCofreMovimento As Integer, ByVal DataFolhaCofre As Date, ByVal DescricaoMovimento As String, ByVal CaixaDebito As Double, ByVal CaixaCredito As Double, ByVal DataMovimento As Date)

        _FK_FolhaCofreMovimento = FKFolhaCofreMovimento
        _Data_FolhaCofre = DataFolhaCofre
        _Descricao_Movimento = DescricaoMovimento
        _Caixa_Debito = CaixaDebito
        _Caixa_Credito = CaixaCredito
        _Data_Movimento = DataMovimento

    End Sub

    Property FK_FolhaCofreMovimento As Integer
    Property Data_FolhaCofre As Date
    Property Descricao_Movimento As String
    Property Caixa_Debito As Double
    Property Caixa_Credito As Double
    Property Data_Movimento As Date

End Class
End Namespace
