' A flat record for a composite-product line with its price: component key, configuration key,
' quantity, price, product key and sector key. The constructor fills these auto-properties in that
' order, and nothing here combines Quantidade and Preco into a total.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoCompostoMaisPreco

    Public Property IdProdutoComposto As Integer
    Public Property IdProdutoConf As Integer
    Public Property Quantidade As Double
    Public Property Preco As Double
    Public Property IdProduto As Integer
    Public Property IdSector As Integer

    Public Sub New(ByVal idprodutocomposto As Integer, ByVal idprodutoconf As Integer, ByVal quantidade As Double, _
                   ByVal preco As Double, ByVal idproduto As Integer, ByVal idsector As Integer)

        Me.IdProdutoComposto = idprodutocomposto
        Me.IdProdutoConf = idprodutoconf
        Me.Quantidade = quantidade
        Me.Preco = preco
        Me.IdProduto = idproduto
        Me.IdSector = idsector

    End Sub

End Class
End Namespace
