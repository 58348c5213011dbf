' A minimal product record: key, name, code, the Produto_Sase flag and a CPV code, all filled in
' one constructor call. DTOProdutoBaseComSetor inherits from it and adds sector data.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoBase

    Private _PK_Produto As Integer
    Private _Nome_Produto As String
    Private _Codigo_Produto As String
    Private _Produto_Sase As Boolean
    ''' <summary>
    ''' An auto-property, assigned in the constructor through Me. because the parameter shares its
    ''' name.
    ''' </summary>
    Public property CodigoCPV as String

    Public Property PK_Produto() As Integer
        Get
            Return _PK_Produto
        End Get
        Set(ByVal value As Integer)
            _PK_Produto = value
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

    Public Property Codigo_Produto() As String
        Get
            Return _Codigo_Produto
        End Get
        Set(ByVal value As String)
            _Codigo_Produto = value
        End Set
    End Property

    Public Property Produto_Sase() As Boolean
        Get
            Return _Produto_Sase
        End Get
        Set(ByVal value As Boolean)
            _Produto_Sase = value
        End Set
    End Property

    ''' <summary>
    ''' Fills every member. ProdutoSase has no ByVal keyword, but VB passes arguments by value by
    ''' default, so it behaves like the others.
    ''' </summary>
    Public Sub New(ByVal PKProduto As Integer, ByVal NomeProduto As String, ByVal CodigoProduto As String, ProdutoSase As Boolean, byVal CodigoCPV as String)
        Me._PK_Produto = PKProduto
        Me._Nome_Produto = NomeProduto
        Me._Codigo_Produto = CodigoProduto
        Me._Produto_Sase = ProdutoSase
        Me.CodigoCPV = CodigoCPV
    End Sub
End Class
End Namespace
