Namespace DALDTOsSASE
''' <summary>
''' A supplier of a configured product (D_ProdutoFornecedor), like DTOProdutoArmazem for its warehouses.
''' </summary>
Public Class DTOProdutoFornecedor
    Public Property PK_ProdutoFornecedor As Integer
    Public Property FK_Fornecedor As Integer
    Public Property Nome_Fornecedor As String
    ''' <summary>
    ''' This activity flag is stored exactly as passed to the constructor.
    ''' </summary>
    Public Property ProdutoFornecedor_Activo As Boolean

    ''' <summary>
    ''' The four values are taken by position. Me marks the property side of each assignment.
    ''' </summary>
    Public Sub New(ByVal PKProdutoFornecedor As Integer, ByVal FKFornecedor As Integer, ByVal NomeFornecedor As String, ByVal ProdutoFornecedorActivo As Boolean)
        Me.PK_ProdutoFornecedor = PKProdutoFornecedor
        Me.FK_Fornecedor = FKFornecedor
        Me.Nome_Fornecedor = NomeFornecedor
        Me.ProdutoFornecedor_Activo = ProdutoFornecedorActivo
    End Sub
End Class
End Namespace
