' Describes one product configuration: the underlying product and its sector, a set of per-sector
' flags, cost, sale and subsidised prices, profit percentage, purchase and sale VAT rates, stock
' quantity, a CPV code, and three child lists for components, suppliers and warehouses. The
' constructor receives every value and stores it without calculation or validation. The properties
' then act as plain read-write access. Figures that look related, such as sale price and cost plus
' profit, are therefore only as consistent as the code that built the object.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations
Imports System.Collections.Generic
Imports TalroZo.DALDTOsSASE
Imports MilaLia

Namespace DALDTOsSASE
Public Class DTOProduto

    ''' <summary>
    ''' Key of this configuration row. FK_Produto, kept separately, points to the product that this
    ''' row configures.
    ''' </summary>
    Private _PK_ProdutoConfiguracao As Integer
    Private _FK_Produto As Integer
    Private _Codigo_Produto As String
    Private _Nome_Produto As String
    Private _Produto_Activo As Boolean
    ''' <summary>
    ''' FK_Sector and the seven Sector_ flags are stored independently. Nothing here keeps the flags
    ''' consistent with the sector key or stops several flags from being true at once.
    ''' </summary>
    Private _FK_Sector As Integer
    Private _Sector_Bufete As Boolean
    Private _Sector_Papelaria As Boolean
    Private _Sector_Refeitorio As Boolean
    Private _Sector_Leite As Boolean
    Private _Sector_Auxilios As Boolean
    Private _Sector_Seguros As Boolean
    Private _Sector_Transportes As Boolean

    ''' <summary>
    ''' The pricing fields are stored as given. Preco_Venda is not derived here from
    ''' PrecoCusto_ComIva and Percentagem_Lucro, and Produto_ComLucro does not switch any
    ''' calculation in this class.
    ''' </summary>
    Private _Produto_ComLucro As Boolean
    Private _PrecoCusto_ComIva As Double
    Private _Preco_Venda As Double
    Private _Preco_Subsidiado As Double
    Private _Percentagem_Lucro As Double
    ''' <summary>
    ''' Key of the purchase VAT entry, carried beside the rate itself in TaxaIva_Compra; this class
    ''' does not keep the two in step.
    ''' </summary>
    Private _FK_IvaCompra As Integer
    Private _TaxaIva_Compra As Double
    Private _TaxaIva_Venda As Double
    ''' <summary>
    ''' A Double, so fractional stock amounts are allowed.
    ''' </summary>
    Private _Quantidade_Stock As Double
    ''' <summary>
    ''' Each of the three child lists holds the reference passed to the constructor, Nothing
    ''' included, and is shared with the caller rather than copied.
    ''' </summary>
    Private _Produto_Composto As List(Of DTOProdutoComposto)
    Private _Produto_Fornecedor As List(Of DTOProdutoFornecedor)
    Private _Produto_Armazem As List(Of DTOProdutoArmazem)
    ''' <summary>
    ''' An auto-property, set at the end of the constructor.
    ''' </summary>
    Public Property CodigoCPV As String

    Public Property PK_ProdutoConfiguracao() As Integer
        Get
            Return _PK_ProdutoConfiguracao
        End Get
        Set(ByVal value As Integer)
            _PK_ProdutoConfiguracao = value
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

    Public Property Codigo_Produto() As String
        Get
            Return _Codigo_Produto
        End Get
        Set(ByVal value As String)
            _Codigo_Produto = value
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

    Public Property Produto_Activo() As Boolean
        Get
            Return _Produto_Activo
        End Get
        Set(ByVal value As Boolean)
            _Produto_Activo = value
        End Set
    End Property

    Public Property FK_Sector() As Integer
        Get
            Return _FK_Sector
        End Get
        Set(ByVal value As Integer)
            _FK_Sector = value
        End Set
    End Property

    Public Property Sector_Bufete() As Boolean
        Get
            Return _Sector_Bufete
        End Get
        Set(ByVal value As Boolean)
            _Sector_Bufete = value
        End Set
    End Property

    Public Property Sector_Papelaria() As Boolean
        Get
            Return _Sector_Papelaria
        End Get
        Set(ByVal value As Boolean)
            _Sector_Papelaria = value
        End Set
    End Property

    Public Property Sector_Refeitorio() As Boolean
        Get
            Return _Sector_Refeitorio
        End Get
        Set(ByVal value As Boolean)
            _Sector_Refeitorio = value
        End Set
    End Property

    Public Property Sector_Leite() As Boolean
        Get
            Return _Sector_Leite
        End Get
        Set(ByVal value As Boolean)
            _Sector_Leite = value
        End Set
    End Property

    Public Property Sector_Auxilios() As Boolean
        Get
            Return _Sector_Auxilios
        End Get
        Set(ByVal value As Boolean)
            _Sector_Auxilios = value
        End Set
    End Property

    Public Property Sector_Seguros() As Boolean
        Get
            Return _Sector_Seguros
        End Get
        Set(ByVal value As Boolean)
            _Sector_Seguros = value
        End Set
    End Property

    ''' <summary>
    ''' The property name has a lowercase t while its field is _Sector_Transportes. VB names are
    ''' case-insensitive, so either spelling in calling code reaches this property.
    ''' </summary>
    Public Property Sector_transportes() As Boolean
        Get
            Return _Sector_Transportes
        End Get
        Set(ByVal value As Boolean)
            _Sector_Transportes = value
        End Set
    End Property

    Public Property Produto_ComLucro() As Boolean
        Get
            Return _Produto_ComLucro
        End Get
        Set(ByVal value As Boolean)
            _Produto_ComLucro = value
        End Set
    End Property

    Public Property PrecoCusto_ComIva() As Double
        Get
            Return _PrecoCusto_ComIva
        End Get
        Set(ByVal value As Double)
            _PrecoCusto_ComIva = value
        End Set
    End Property

    Public Property Preco_Venda() As Double
        Get
            Return _Preco_Venda
        End Get
        Set(ByVal value As Double)
            _Preco_Venda = value
        End Set
    End Property

    Public Property Preco_Subsidiado() As Double
        Get
            Return _Preco_Subsidiado
        End Get
        Set(ByVal value As Double)
            _Preco_Subsidiado = value
        End Set
    End Property

    Public Property Percentagem_Lucro() As Double
        Get
            Return _Percentagem_Lucro
        End Get
        Set(ByVal value As Double)
            _Percentagem_Lucro = value
        End Set
    End Property

    Public Property FK_IvaCompra() As Integer
        Get
            Return _FK_IvaCompra
        End Get
        Set(ByVal value As Integer)
            _FK_IvaCompra = value
        End Set
    End Property

    Public Property TaxaIva_Compra() As Double
        Get
            Return _TaxaIva_Compra
        End Get
        Set(ByVal value As Double)
            _TaxaIva_Compra = value
        End Set
    End Property

    Public Property TaxaIva_Venda() As Double
        Get
            Return _TaxaIva_Venda
        End Get
        Set(ByVal value As Double)
            _TaxaIva_Venda = value
        End Set
    End Property

    Public Property Quantidade_Stock() As Double
        Get
            Return _Quantidade_Stock
        End Get
        Set(ByVal value As Double)
            _Quantidade_Stock = value
        End Set
    End Property

    Public Property Produto_Composto() As List(Of DTOProdutoComposto)
        Get
            Return _Produto_Composto
        End Get
        Set(ByVal value As List(Of DTOProdutoComposto))
            _Produto_Composto = value
        End Set
    End Property

    Public Property Produto_Fornecedor() As List(Of DTOProdutoFornecedor)
        Get
            Return _Produto_Fornecedor
        End Get
        Set(ByVal value As List(Of DTOProdutoFornecedor))
            _Produto_Fornecedor = value
        End Set
    End Property

    Public Property Produto_Armazem() As List(Of DTOProdutoArmazem)
        Get
            Return _Produto_Armazem
        End Get
        Set(ByVal value As List(Of DTOProdutoArmazem))
            _Produto_Armazem = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter order does not follow the field order. The seguros and transportes flags come
    ''' after the three lists, and CodigoCPV comes last. Positional callers must follow this order,
    ''' and because many neighbouring parameters are Boolean or Double, a swap compiles without
    ''' error.
    ''' </summary>
    Public Sub New(ByVal PKProdutoConfiguracao As Integer, ByVal FKProduto As Integer, ByVal CodigoProduto As String, ByVal NomeProduto As String, ByVal ProdutoActivo As Boolean,
                   ByVal FKSector As Integer, ByVal SectorBufete As Boolean, ByVal SectorPapelaria As Boolean, ByVal SectorRefeitorio As Boolean, ByVal SectorLeite As Boolean,
                   ByVal SectorAuxilios As Boolean, ByVal ProdutoComLucro As Boolean, ByVal PrecoCustoComIva As Double, ByVal PrecoVenda As Double, ByVal PrecoSubsidiado As Double, ByVal PercentagemLucro As Double,
                   ByVal FKIvaCompra As Integer, ByVal TaxaIvaCompra As Double, ByVal TaxaIvaVenda As Double, ByVal QuantidadeStock As Double, ByVal ProdutoComposto As List(Of DTOProdutoComposto),
                   ByVal ProdutoFornecedor As List(Of DTOProdutoFornecedor), ByVal ProdutoArmazem As List(Of DTOProdutoArmazem), ByVal SectorSeguro As Boolean, ByVal SectorTransporte As Boolean, ByVal CodigoCPV As String)

        Me._PK_ProdutoConfiguracao = PKProdutoConfiguracao
        Me._FK_Produto = FKProduto
        Me._Codigo_Produto = CodigoProduto
        Me._Nome_Produto = NomeProduto
        Me._Produto_Activo = ProdutoActivo
        Me._FK_Sector = FKSector
        Me._Sector_Bufete = SectorBufete
        Me._Sector_Papelaria = SectorPapelaria
        Me._Sector_Refeitorio = SectorRefeitorio
        Me._Sector_Leite = SectorLeite
        Me._Sector_Auxilios = SectorAuxilios
        Me._Produto_ComLucro = ProdutoComLucro
        Me._PrecoCusto_ComIva = PrecoCustoComIva
        Me._Preco_Venda = PrecoVenda
        Me._Preco_Subsidiado = PrecoSubsidiado
        Me._Percentagem_Lucro = PercentagemLucro
        Me._FK_IvaCompra = FKIvaCompra
        Me._TaxaIva_Compra = TaxaIvaCompra
        Me._TaxaIva_Venda = TaxaIvaVenda
        Me._Quantidade_Stock = QuantidadeStock
        Me._Produto_Composto = ProdutoComposto
        Me._Produto_Fornecedor = ProdutoFornecedor
        Me._Produto_Armazem = ProdutoArmazem
        ' These two go through the property setters instead of the fields. The setters only
        ' assign, so the result is the same.
        Me.Sector_Seguros = SectorSeguro
        Me.Sector_transportes = SectorTransporte
        ' The parameter has the same name as the property, so the Me. prefix is what sends the
        ' value to the property rather than back to the parameter.
        Me.CodigoCPV = CodigoCPV

    End Sub

End Class
End Namespace
