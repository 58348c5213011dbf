' Holds one identification type row. The constructor stores its Tipo parameter in Codigo and
' NomeTipoIdentificacao in Descricao, and there is no parameterless constructor.
Namespace DALDTOs
Public Class DTOTipoIdentificacao
    Public Property PK_ME_TipoIdentificacao As Integer
    Public Property Codigo As Integer
    Public Property Descricao As String

    Sub New(PKMETipoIdentificacao As Integer,
               Tipo As Integer,
               NomeTipoIdentificacao As String)
        Me._PK_ME_TipoIdentificacao = PKMETipoIdentificacao
        Me._Codigo = Tipo
        Me._Descricao = NomeTipoIdentificacao
    End Sub
End Class
End Namespace
