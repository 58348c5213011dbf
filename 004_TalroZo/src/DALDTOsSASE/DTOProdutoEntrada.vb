' Records one product entry: its key, a charge key, the quantity and the entry date, plus five
' auto-properties for manual entries. The constructor sets all nine. The first four go to backing
' fields and the last five straight to the auto-properties.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoEntrada
    Private _PK_ProdutoEntrada As Integer
    Private _FK_EncargoProduto As Integer
    Private _Quantidade As Double
    ''' <summary>
    ''' Unlike the text dates in the neighbouring records, this is a real Date, so callers must pass
    ''' an already parsed value.
    ''' </summary>
    Private _DataEntrada As Date

    Public Property PK_ProdutoEntrada() As Integer
        Get
            Return _PK_ProdutoEntrada
        End Get
        Set(ByVal value As Integer)
            _PK_ProdutoEntrada = value
        End Set
    End Property
    Public Property FK_EncargoProduto() As Integer
        Get
            Return _FK_EncargoProduto
        End Get
        Set(ByVal value As Integer)
            _FK_EncargoProduto = value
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
    Public Property DataEntrada() As Date
        Get
            Return _DataEntrada
        End Get
        Set(ByVal value As Date)
            _DataEntrada = value
        End Set
    End Property
    ''' <summary>
    ''' These five auto-properties have public names that start with an underscore, so callers reach
    ''' them as, for example, obj._ValorEntradaManual. They still have the usual Get and Set.
    ''' </summary>
    Public Property _FKRelacaoNecessidadesProduto() As Integer
    Public Property _FKProdutoConfiguracaoEntradaM() As Integer
    Public Property _ValorEntradaManual() As Double
    Public Property _EntradaManualProgramaExterno() As Boolean
    Public Property _FKArmazemEntradaManual() As Integer

    ''' <summary>
    ''' The parameter dataEntrada differs from the DataEntrada property only by case. Writing to
    ''' Me._DataEntrada keeps the assignment unambiguous.
    ''' </summary>
    Public Sub New(ByVal IDProdutoEntrada As Integer, ByVal IDEncargoProduto As Integer, ByVal QuantidadeProduto As Double, dataEntrada As Date, FKRelacaoNecessidadesProduto As Integer, FKProdutoConfiguracaoEntradaM As Integer, ValorEntradaManual As Double, EntradaManualProgramaExterno As Boolean, FKArmazemEntradaManual As Integer)

        Me._PK_ProdutoEntrada = IDProdutoEntrada
        Me._FK_EncargoProduto = IDEncargoProduto
        Me._Quantidade = QuantidadeProduto
        Me._DataEntrada = dataEntrada
        Me._FKRelacaoNecessidadesProduto = FKRelacaoNecessidadesProduto
        Me._FKProdutoConfiguracaoEntradaM = FKProdutoConfiguracaoEntradaM
        Me._ValorEntradaManual = ValorEntradaManual
        Me._EntradaManualProgramaExterno = EntradaManualProgramaExterno
        Me._FKArmazemEntradaManual = FKArmazemEntradaManual
    End Sub
End Class
End Namespace
