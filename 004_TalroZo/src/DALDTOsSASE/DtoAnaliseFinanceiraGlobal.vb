' Holds one row of a global financial summary for a parent analysis, identified by a type code,
' its description and abbreviation, and a Numero string. It then carries balances: SaldoInicial,
' ReceitaPropriaNumerario, VerbaEnviadaPelaDRE, DespesasPagas, SaldoFinal, the two accumulated
' amounts and PosicaoEconomica. The single constructor fills every member, including one
' auto-property, and the properties then read and write fields directly. No balance is derived
' from the others, so relations between them hold only if the caller supplies consistent values.
Namespace DALDTOsSASE
Public Class DtoAnaliseFinanceiraGlobal
    Private _PK_AnaliseFinanceiraGlobal As Integer
    Private _FK_AnaliseFinanceira As Integer
    Private _Tipo As Integer
    ''' <summary>
    ''' Numero is a String, so values such as leading zeros are kept as given and comparisons on it
    ''' are textual.
    ''' </summary>
    Private _Numero As String
    Private _DescricaoTipo As String
    Private _SiglaTipo As String
    Private _SaldoInicial As Double
    Private _ReceitaPropriaNumerario As Double
    Private _VerbaEnviadaPelaDRE As Double
    ''' <summary>
    ''' PropN is the one String among the balance amounts and is stored unchanged.
    ''' </summary>
    Private _PropN As String
    Private _DespesasPagas As Double
    ''' <summary>
    ''' Not computed from _SaldoInicial, the receipts and _DespesasPagas. With 100, 50 and 30 passed
    ''' for those, _SaldoFinal still holds whatever was passed for it, not 120.
    ''' </summary>
    Private _SaldoFinal As Double
    Private _ReceitaNaoCobradasAcumuladas As Double
    Private _EncargosAssumidosENaoSatisfeitosAcumulados As Double
    ''' <summary>
    ''' Likewise stored as given rather than derived from the balance and accumulated amounts.
    ''' </summary>
    Private _PosicaoEconomica As Double


    ''' <summary>
    ''' Public auto-property whose underscore-prefixed name is its public name; apart from the
    ''' constructor, nothing in this class reads or writes it.
    ''' </summary>
    Public Property _OrdenacaoParaQuandoNecessario As Double

    Public Property PK_AnaliseFinanceiraGlobal As Integer
        Get
            Return _PK_AnaliseFinanceiraGlobal
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraGlobal = value
        End Set
    End Property

    Public Property FK_AnaliseFinanceira As Integer
        Get
            Return _FK_AnaliseFinanceira
        End Get
        Set(ByVal value As Integer)
            _FK_AnaliseFinanceira = value
        End Set
    End Property

    Public Property Tipo As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal value As Integer)
            _Tipo = value
        End Set
    End Property

    Public Property Numero As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Public Property DescricaoTipo As String
        Get
            Return _DescricaoTipo
        End Get
        Set(ByVal value As String)
            _DescricaoTipo = value
        End Set
    End Property

    Public Property SiglaTipo As String
        Get
            Return _SiglaTipo
        End Get
        Set(ByVal value As String)
            _SiglaTipo = value
        End Set
    End Property

    Public Property SaldoInicial As Double
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal value As Double)
            _SaldoInicial = value
        End Set
    End Property

    Public Property ReceitaPropriaNumerario As Double
        Get
            Return _ReceitaPropriaNumerario
        End Get
        Set(ByVal value As Double)
            _ReceitaPropriaNumerario = value
        End Set
    End Property

    Public Property VerbaEnviadaPelaDRE As Double
        Get
            Return _VerbaEnviadaPelaDRE
        End Get
        Set(ByVal value As Double)
            _VerbaEnviadaPelaDRE = value
        End Set
    End Property

    Public Property PropN As String
        Get
            Return _PropN
        End Get
        Set(ByVal value As String)
            _PropN = value
        End Set
    End Property

    Public Property DespesasPagas As Double
        Get
            Return _DespesasPagas
        End Get
        Set(ByVal value As Double)
            _DespesasPagas = value
        End Set
    End Property

    Public Property SaldoFinal As Double
        Get
            Return _SaldoFinal
        End Get
        Set(ByVal value As Double)
            _SaldoFinal = value
        End Set
    End Property

    Public Property ReceitaNaoCobradasAcumuladas As Double
        Get
            Return _ReceitaNaoCobradasAcumuladas
        End Get
        Set(ByVal value As Double)
            _ReceitaNaoCobradasAcumuladas = value
        End Set
    End Property

    Public Property EncargosAssumidosENaoSatisfeitosAcumulados As Double
        Get
            Return _EncargosAssumidosENaoSatisfeitosAcumulados
        End Get
        Set(ByVal value As Double)
            _EncargosAssumidosENaoSatisfeitosAcumulados = value
        End Set
    End Property

    Public Property PosicaoEconomica As Double
        Get
            Return _PosicaoEconomica
        End Get
        Set(ByVal value As Double)
            _PosicaoEconomica = value
        End Set
    End Property

    ''' <summary>
    ''' Only constructor. Arguments follow field order except that OrdenacaoParaQuandoNecessario is
    ''' appended last. With several Doubles and several Strings adjacent, a shifted positional
    ''' argument still compiles.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraGlobal As Integer, FK_AnaliseFinanceira As Integer, Tipo As Integer, Numero As String, DescricaoTipo As String, SiglaTipo As String, SaldoInicial As Double, ReceitaPropriaNumerario As Double, VerbaEnviadaPelaDRE As Double, PropN As String, DespesasPagas As Double, SaldoFinal As Double, ReceitaNaoCobradasAcumuladas As Double, EncargosAssumidosENaoSatisfeitosAcumulados As Double, PosicaoEconomica As Double, OrdenacaoParaQuandoNecessario As Double)
        ' Assignments run in a different order from the parameters, with _FK_AnaliseFinanceira
        ' near the end. Order is irrelevant since each line writes a distinct member, but adding a
        ' field means updating this list as well as the signature.
        _PK_AnaliseFinanceiraGlobal = PK_AnaliseFinanceiraGlobal
        _Tipo = Tipo
        _Numero = Numero
        _SaldoInicial = SaldoInicial
        _ReceitaPropriaNumerario = ReceitaPropriaNumerario
        _VerbaEnviadaPelaDRE = VerbaEnviadaPelaDRE
        _PropN = PropN
        _DespesasPagas = DespesasPagas
        _SaldoFinal = SaldoFinal
        _ReceitaNaoCobradasAcumuladas = ReceitaNaoCobradasAcumuladas
        _EncargosAssumidosENaoSatisfeitosAcumulados = EncargosAssumidosENaoSatisfeitosAcumulados
        _PosicaoEconomica = PosicaoEconomica
        _SiglaTipo = SiglaTipo
        _DescricaoTipo = DescricaoTipo
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _OrdenacaoParaQuandoNecessario = OrdenacaoParaQuandoNecessario
    End Sub
End Class
End Namespace
