' Extends DTOProdutoBase with a sector key and an active flag. Its constructor hands the first
' four arguments and CodigoCPV to the base constructor, then sets its own two fields.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoBaseComSetor
    Inherits DTOProdutoBase

    Private _IDSetor As Integer
    Private _Produto_Ativo As Boolean
    Public Sub New(ByVal PKProduto As Integer, _
                   ByVal NomeProduto As String, ByVal CodigoProduto As String, ProdutoSase As Boolean, IDSetor As Integer, _
                   ProdutoAtivo As Boolean,byVal CodigoCPV as String)

        ' A VB constructor must call the base constructor first. This call fills key, name, code,
        ' the Produto_Sase flag and CodigoCPV before the sector fields are set.
        MyBase.New(PKProduto, NomeProduto, CodigoProduto, ProdutoSase,CodigoCPV)
        _IDSetor = IDSetor
        _Produto_Ativo = ProdutoAtivo
    End Sub

    Public Property IDSetor() As Integer
        Get
            Return _IDSetor
        End Get
        Set(ByVal value As Integer)
            _IDSetor = value
        End Set
    End Property

    Public Property Produto_Ativo() As Boolean
        Get
            Return _Produto_Ativo
        End Get
        Set(ByVal value As Boolean)
            _Produto_Ativo = value
        End Set
    End Property

End Class
End Namespace
