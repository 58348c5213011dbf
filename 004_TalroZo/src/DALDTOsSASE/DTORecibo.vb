Namespace DALDTOsSASE
''' <summary>
''' A receipt of the social services' economic year: number, date (as dd-mm-yyyy text, "" when unset),
''' entity, description, amount and how it was paid.
''' </summary>
Public Class DTORecibo

    ''' <summary>
    ''' The constructor takes eleven values by position. Several neighbouring ones are Strings, such
    ''' as nifEntidade, nomeEntidade and descricaoRecibo, so swapping them compiles unnoticed.
    ''' </summary>
    Public Sub New(ByVal pkRecibo As Integer, ByVal fkFornecedor As Integer, ByVal numeroRecibo As String, ByVal dataRecibo As String, ByVal nifEntidade As String,
                   ByVal nomeEntidade As String, ByVal descricaoRecibo As String, ByVal valorRecibo As Double, ByVal formaPagamento As String, ByVal numeroCheque As String, ByVal nomeBanco As String)
        PK_Recibo = pkRecibo
        FK_Fornecedor = fkFornecedor
        Numero_Recibo = numeroRecibo
        Data_Recibo = dataRecibo
        NIF_Entidade = nifEntidade
        Nome_Entidade = nomeEntidade
        Descricao_Recibo = descricaoRecibo
        Valor_Recibo = valorRecibo
        Forma_Pagamento = formaPagamento
        Numero_Cheque = numeroCheque
        Nome_Banco = nomeBanco
    End Sub

    Property PK_Recibo As Integer
    Property FK_Fornecedor As Integer
    ''' <summary>
    ''' The receipt and cheque numbers are Strings, so leading zeros and non-digit characters are
    ''' kept as given.
    ''' </summary>
    Property Numero_Recibo As String
    Property Data_Recibo As String
    Property NIF_Entidade As String
    Property Nome_Entidade As String
    Property Descricao_Recibo As String
    ''' <summary>
    ''' The amount is a Double and is stored unrounded.
    ''' </summary>
    Property Valor_Recibo As Double
    Property Forma_Pagamento As String
    Property Numero_Cheque As String
    Property Nome_Banco As String

End Class
End Namespace
