' One component line of a composite product: its own key, the key of the product configuration it
' belongs to, the component's name and the quantity used. DTOProduto holds a list of these in
' Produto_Composto. The constructor fills every field, and the properties read or replace them.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoComposto


    Private _PK_ProdutoComposto As Integer
    Private _FK_ProdutoConfiguracao As Integer
    Private _Nome_Produto As String
    ''' <summary>
    ''' A Double, so fractional quantities such as 0.25 of a unit per composite are allowed.
    ''' </summary>
    Private _Quantidade_Usada As Double

    Public Property PK_ProdutoComposto() As Integer
        Get
            Return _PK_ProdutoComposto
        End Get
        Set(ByVal value As Integer)
            _PK_ProdutoComposto = value
        End Set
    End Property

    Public Property FK_ProdutoConfiguracao() As Integer
        Get
            Return _FK_ProdutoConfiguracao
        End Get
        Set(ByVal value As Integer)
            _FK_ProdutoConfiguracao = value
        End Set
    End Property

    Public Property Nome_Produto() As String
        Get
            Return _Nome_Produto
        End Get
        Set(ByVal value As String)
            _Nome_Produto = value
        End Set
    End Property

    Public Property Quantidade_Usada() As Double
        Get
            Return _Quantidade_Usada
        End Get
        Set(ByVal value As Double)
            _Quantidade_Usada = value
        End Set
    End Property

    ''' <summary>
    ''' The name parameter comes before the quantity, even though the quantity is assigned first.
    ''' The assignment order has no effect, since each line writes a separate field.
    ''' </summary>
    Public Sub New(ByVal PKProdutoComposto As Integer, ByVal FKProdutoConfiguracao As Integer, _
    ByVal NomeProduto As String, ByVal QuantidadeUsada As Double)

        Me._PK_ProdutoComposto = PKProdutoComposto
        Me._FK_ProdutoConfiguracao = FKProdutoConfiguracao
        Me._Quantidade_Usada = QuantidadeUsada
        Me._Nome_Produto = NomeProduto

    End Sub
End Class
End Namespace
