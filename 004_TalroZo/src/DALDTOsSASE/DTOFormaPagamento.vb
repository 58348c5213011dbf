Namespace DALDTOsSASE
''' <summary>
''' A form of payment (S_FormaPagamento): its kind, abbreviation and description.
''' </summary>
Public Class DTOFormaPagamento

    Public Sub New(ByVal pkFormaPagamento As Integer, ByVal tipo As String, ByVal sigla As String, ByVal descricao As String)
        PK_FormaPagamento = pkFormaPagamento
        Me.Tipo = tipo
        Me.Sigla = sigla
        Me.Descricao = descricao
    End Sub

    Property PK_FormaPagamento As Integer
    Property Tipo As String
    Property Sigla As String
    Property Descricao As String

End Class
End Namespace
