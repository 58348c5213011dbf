' Flattens a DtoAnaliseFinanceiraGlobal into eight Double figures under shorter names, so code
' holding this type needs no reference to the source object after construction. The constructor is
' the only place values are copied, and Doubles are copied by value, so later changes to the
' source are not reflected here. Each property can still be overwritten afterwards, and nothing
' recomputes SaldoFinal or PosicaoEconomica from the other figures.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraGlobalMisi
    Private _SaldoInicial As Double
    Private _ReceitasProprias As Double
    Private _VerbaEnviada As Double
    Private _DespesasPagas As Double
    Private _SaldoFinal As Double
    Private _ReceitasNaoCobradas As Double
    Private _EncargosAssumidos As Double
    Private _PosicaoEconomica As Double

    Public Property SaldoInicial() As Double
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal value As Double)
            _SaldoInicial = value
        End Set
    End Property

    Public Property ReceitasProprias() As Double
        Get
            Return _ReceitasProprias
        End Get
        Set(ByVal value As Double)
            _ReceitasProprias = value
        End Set
    End Property

    Public Property VerbaEnviada() As Double
        Get
            Return _VerbaEnviada
        End Get
        Set(ByVal value As Double)
            _VerbaEnviada = value
        End Set
    End Property

    Public Property DespesasPagas() As Double
        Get
            Return _DespesasPagas
        End Get
        Set(ByVal value As Double)
            _DespesasPagas = value
        End Set
    End Property

    Public Property SaldoFinal() As Double
        Get
            Return _SaldoFinal
        End Get
        Set(ByVal value As Double)
            _SaldoFinal = value
        End Set
    End Property

    Public Property ReceitasNaoCobradas() As Double
        Get
            Return _ReceitasNaoCobradas
        End Get
        Set(ByVal value As Double)
            _ReceitasNaoCobradas = value
        End Set
    End Property

    Public Property EncargosAssumidos() As Double
        Get
            Return _EncargosAssumidos
        End Get
        Set(ByVal value As Double)
            _EncargosAssumidos = value
        End Set
    End Property

    Public Property PosicaoEconomica() As Double
        Get
            Return _PosicaoEconomica
        End Get
        Set(ByVal value As Double)
            _PosicaoEconomica = value
        End Set
    End Property

    ''' <summary>
    ''' Passing Nothing throws a NullReferenceException on the first read. Several source members
    ''' are renamed here, e.g. ReceitaPropriaNumerario becomes ReceitasProprias and
    ''' VerbaEnviadaPelaDRE becomes VerbaEnviada, so search by the source names when tracing where a
    ''' figure came from.
    ''' </summary>
    Public Sub New(ByVal dto As DtoAnaliseFinanceiraGlobal)
        _SaldoInicial = dto.SaldoInicial
        _ReceitasProprias = dto.ReceitaPropriaNumerario
        _VerbaEnviada = dto.VerbaEnviadaPelaDRE
        _DespesasPagas = dto.DespesasPagas
        _SaldoFinal = dto.SaldoFinal
        _ReceitasNaoCobradas = dto.ReceitaNaoCobradasAcumuladas
        _EncargosAssumidos = dto.EncargosAssumidosENaoSatisfeitosAcumulados
        _PosicaoEconomica = dto.PosicaoEconomica
    End Sub

End Class
End Namespace
