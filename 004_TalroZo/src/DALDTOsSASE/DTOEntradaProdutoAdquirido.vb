' Describes one acquired product entry: name, quantity, value and date, plus an RDF number, its
' total value and a ComLucro flag, all set once by the constructor.
Namespace DALDTOsSASE
Public Class DTOEntradaProdutoAdquirido
    Public Property Produto As String
    Public Property Quantidade As Double
    Public Property Valor As Double
    Public Property Data As Date
    Public Property _NumeroRDF As Integer
    ''' <summary>
    ''' Held separately from Valor and Quantidade; nothing derives one from the others.
    ''' </summary>
    Public Property _ValorTotalRDF As Double
    Public Property _ComLucro As Boolean


    Public Sub New(produto As String, Quantidade As Double, valor As Double, data As Date, NumeroRDF As Integer, ValorTotalRDF As Double, ComLucro As Boolean)
        Me.Produto = produto
        Me.Quantidade = Quantidade
        Me.Valor = valor
        Me.Data = data
        Me._NumeroRDF = NumeroRDF
        Me._ValorTotalRDF = ValorTotalRDF
        Me._ComLucro = ComLucro
    End Sub
End Class
End Namespace
