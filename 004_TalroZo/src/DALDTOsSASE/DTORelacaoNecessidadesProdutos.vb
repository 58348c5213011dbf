' Holds one product line of a needs list, linking a product to a requisition and an RDF with
' quantity, stock, unit price, sector and VAT data. Some members are private fields behind
' pass-through properties and others are auto-properties. A single twenty-argument constructor
' sets both kinds, and no member computes anything. Boolean flags and their String forms, the VAT
' total and SaldoFinal are all stored exactly as passed.
Namespace DALDTOsSASE
Public Class DTORelacaoNecessidadesProdutos

    Private _PK_RelacaoNecessidadeProduto As Integer
    Private _FK_Produto As Integer
    Private _FK_RelacaoNecessidades As Integer
    Private _FK_Requisicao As Integer
    Private _FK_RDF As Integer
    ''' <summary>
    ''' Cabimento and CabimentoString, like Autorizacao and AutorizacaoString, are separate fields.
    ''' The class never derives the text from the flag, so a caller that changes one through its
    ''' setter must also update the other or the two will disagree.
    ''' </summary>
    Private _Cabimento As Boolean
    Private _CabimentoString As String
    Private _Autorizacao As Boolean
    Private _AutorizacaoString As String
    Private _Quantidade As Double
    Private _Stock As Double
    Private _PrecoUnitario As Double
    Private _Sector As String
    Private _FK_Sector As Integer
    ''' <summary>
    ''' ValorIVA is a String that receives the constructor's DescricaoIVA argument, while FK_Iva
    ''' holds the Integer key. ValorTotal_ComIva arrives ready-made and is not computed here from
    ''' Quantidade, PrecoUnitario or any rate.
    ''' </summary>
    Public Property ValorIVA As String
    Public Property ValorTotal_ComIva As Double
    Public Property SaldoFinal As Double
    Public Property FK_Iva As Integer
    ''' <summary>
    ''' _NumeroRequisicao and _NumeroRDF are public auto-properties with leading underscores. They
    ''' hold text numbers beside the Integer keys FK_Requisicao and FK_RDF, and nothing keeps each
    ''' pair consistent.
    ''' </summary>
    Public Property _NumeroRequisicao As String
    Public Property _NumeroRDF As String

    Public Property FK_Sector() As Integer
        Get
            Return _FK_Sector
        End Get
        Set(ByVal value As Integer)
            _FK_Sector = value
        End Set
    End Property

    Public Property CabimentoString() As String
        Get
            Return _CabimentoString
        End Get
        Set(ByVal value As String)
            _CabimentoString = value
        End Set
    End Property

    Public Property AutorizacaoString() As String
        Get
            Return _AutorizacaoString
        End Get
        Set(ByVal value As String)
            _AutorizacaoString = value
        End Set
    End Property

    Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal value As String)
            _Sector = value
        End Set
    End Property

    Public Property PK_RElacaoNecessidadeProduto() As Integer
        Get
            Return _PK_RelacaoNecessidadeProduto
        End Get
        Set(ByVal value As Integer)
            _PK_RelacaoNecessidadeProduto = value
        End Set
    End Property
    Public Property FK_Produto() As Integer
        Get
            Return _FK_Produto
        End Get
        Set(ByVal value As Integer)
            _FK_Produto = value
        End Set
    End Property
    Public Property FK_RelacaoNecessidades() As Integer
        Get
            Return _FK_RelacaoNecessidades
        End Get
        Set(ByVal value As Integer)
            _FK_RelacaoNecessidades = value
        End Set
    End Property
    Public Property FK_Requisicao() As Integer
        Get
            Return _FK_Requisicao
        End Get
        Set(ByVal value As Integer)
            _FK_Requisicao = value
        End Set
    End Property
    Public Property FK_RDF() As Integer
        Get
            Return _FK_RDF
        End Get
        Set(ByVal value As Integer)
            _FK_RDF = value
        End Set
    End Property
    Public Property Cabimento() As Boolean
        Get
            Return _Cabimento
        End Get
        Set(ByVal value As Boolean)
            _Cabimento = value
        End Set
    End Property
    Public Property Autorizacao() As Boolean
        Get
            Return _Autorizacao
        End Get
        Set(ByVal value As Boolean)
            _Autorizacao = value
        End Set
    End Property
    Public Property Quantidade() As Double
        Get
            Return _Quantidade
        End Get
        Set(ByVal value As Double)
            _Quantidade = value
        End Set
    End Property
    Public Property Stock() As Double
        Get
            Return _Stock
        End Get
        Set(ByVal value As Double)
            _Stock = value
        End Set
    End Property
    Public Property PrecoUnitario() As Double
        Get
            Return _PrecoUnitario
        End Get
        Set(ByVal value As Double)
            _PrecoUnitario = value
        End Set
    End Property

    ''' <summary>
    ''' Twenty positional parameters, with several adjacent ones of the same type: Quantidade, Stock
    ''' and PrecoUnitario are Double, and sector, cabimentoEmString and autorizacaoEmString are
    ''' String. A misordered call therefore compiles. The order also differs from field order:
    ''' sector precedes the two String flags, and idSector follows them.
    ''' </summary>
    Public Sub New(ByVal IDRelacaoNecessidadeProduto As Integer, ByVal IDProduto As Integer, ByVal IDRelacaoNecessidades As Integer,
                   ByVal IDRequisicao As Integer, IDRDF As Integer, ByVal Cabimento As Boolean, ByVal Autorizacao As Boolean, ByVal Quantidade As Double,
                   ByVal Stock As Double, ByVal PrecoUnitario As Double, ByVal sector As String, ByVal cabimentoEmString As String,
                   ByVal autorizacaoEmString As String, idSector As Integer, FkIva As Integer, ValorTotalComIva As Double, DescricaoIVA As String, SaldoFinal As Double, NumeroRequisicao As String, NumeroRDF As String)
        _PK_RelacaoNecessidadeProduto = IDRelacaoNecessidadeProduto
        _FK_Produto = IDProduto
        _FK_RelacaoNecessidades = IDRelacaoNecessidades
        _FK_Requisicao = IDRequisicao
        _FK_RDF = IDRDF
        _Cabimento = Cabimento
        _Autorizacao = Autorizacao
        _Quantidade = Quantidade
        _Stock = Stock
        _PrecoUnitario = PrecoUnitario
        _AutorizacaoString = autorizacaoEmString
        _CabimentoString = cabimentoEmString
        _FK_Sector = idSector
        _Sector = sector
        Me.FK_Iva = FkIva
        Me.ValorTotal_ComIva = ValorTotalComIva
        Me.ValorIVA = DescricaoIVA
        ' Me is required here because the SaldoFinal parameter shadows the same-named property.
        ' Without it, the line would assign the parameter to itself and leave the property at 0.
        ' The same shadowing applies to Cabimento, Quantidade and the others, which is why those
        ' are written to the underscored fields.
        Me.SaldoFinal = SaldoFinal
        _NumeroRequisicao = NumeroRequisicao
        _NumeroRDF = NumeroRDF
    End Sub

End Class
End Namespace
