' Defines a product record and a loader method that returns an empty product list.
Namespace EnsinoBasico
Public Class FaturacaoLoader
    Class Produto
        Property ID As Integer
        Property Descricao As String
        Property Preco As String
    End Class
    Public Function GetProdutos() As List(Of Produto)

        Dim lista As New List(Of Produto)

        ' Each call returns its own new, empty list.
        Return lista
    End Function
End Class
End Namespace
