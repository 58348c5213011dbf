' Records one stock exit: which idProdConf left which idArmazem, when, with what TipoSaida,
' quantity and value, and whether it was entered manually. It can also carry a
' DTOEntradaProdutoArmazem in Transferencia and a list of further DTOSaidaProduto objects. Through
' that list one exit can hold child exits that hold their own, so callers may need to walk it
' recursively. A single ten-argument constructor sets everything, and the properties pass values
' straight through.
Imports System.Collections.Generic

Namespace DALDTOsSASE
Public Class DTOSaidaProduto
    Private _idSaidaProduto As Integer
    Private _idProdConf As Integer
    Private _idArmazem As Integer
    Private _Data As DateTime
    Private _QuantidadeSaida As Double
    ''' <summary>
    ''' TipoSaida is a bare Integer with no range check; whoever sets it decides its meaning.
    ''' </summary>
    Private _TipoSaida As Integer
    Private _ValorSaida As Double
    Private _SaidaManual As Boolean
    ''' <summary>
    ''' Transferencia is stored as given, and nothing here rejects Nothing.
    ''' </summary>
    Private _Transferencia As DTOEntradaProdutoArmazem
    ''' <summary>
    ''' Nothing prevents this list from being Nothing or from containing this same object, so
    ''' recursive walkers should guard against both.
    ''' </summary>
    Public Property LSaidasProdutoComposto As List(Of DTOSaidaProduto)
    Public Property idSaidaProduto() As Integer
        Get
            Return _idSaidaProduto
        End Get
        Set(ByVal value As Integer)
            _idSaidaProduto = value
        End Set
    End Property
    Public Property SaidaManual() As Boolean
        Get
            Return _SaidaManual
        End Get
        Set(ByVal value As Boolean)
            _SaidaManual = value
        End Set
    End Property
    Public Property Data() As DateTime
        Get
            Return _Data
        End Get
        Set(ByVal value As DateTime)
            _Data = value
        End Set
    End Property
    Public Property QuantidadeSaida() As Double
        Get
            Return _QuantidadeSaida
        End Get
        Set(ByVal value As Double)
            _QuantidadeSaida = value
        End Set
    End Property
    Public Property TipoSaida() As Integer
        Get
            Return _TipoSaida
        End Get
        Set(ByVal value As Integer)
            _TipoSaida = value
        End Set
    End Property
    Public Property ValorSaida() As Double
        Get
            Return _ValorSaida
        End Get
        Set(ByVal value As Double)
            _ValorSaida = value
        End Set
    End Property
    Public Property idProdConf() As Integer
        Get
            Return _idProdConf
        End Get
        Set(ByVal value As Integer)
            _idProdConf = value
        End Set
    End Property
    Public Property idArmazem() As Integer
        Get
            Return _idArmazem
        End Get
        Set(ByVal value As Integer)
            _idArmazem = value
        End Set
    End Property
    Public Property Transferencia() As DTOEntradaProdutoArmazem
        Get
            Return _Transferencia
        End Get
        Set(ByVal value As DTOEntradaProdutoArmazem)
            _Transferencia = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order differs from field order: saidamanual comes first and idsaidaproduto eighth.
    ''' valorsaida and qntSaida are adjacent Doubles. Passing quantity 5 and value 12.5 in the wrong
    ''' order yields QuantidadeSaida = 12.5 and ValorSaida = 5 with no compile error.
    ''' </summary>
    Public Sub New(ByVal saidamanual As Boolean, ByVal idprodconf As Integer, ByVal idarmazem As Integer, ByVal data As DateTime,
                   ByVal tipoSaida As Integer, ByVal valorsaida As Double, ByVal qntSaida As Double, ByVal idsaidaproduto As Integer,
                   ByVal transferencia As DTOEntradaProdutoArmazem, ByVal lsaidasprodutocomposto As List(Of DTOSaidaProduto))
        _SaidaManual = saidamanual
        _idProdConf = idprodconf
        _idArmazem = idarmazem
        _Data = data
        _TipoSaida = tipoSaida
        _ValorSaida = valorsaida
        _QuantidadeSaida = qntSaida
        _idSaidaProduto = idsaidaproduto
        _Transferencia = transferencia
        Me.LSaidasProdutoComposto = lsaidasprodutocomposto
    End Sub
End Class
End Namespace
