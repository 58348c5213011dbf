' Describes one escalao for a given escola, ano lectivo and nivel de ensino: its abbreviation and
' description, a pair of current limits, a pair of initial limits, a display order, two flags and
' an abono familia code. The constructor sets all fifteen values, and every property can be
' changed afterwards. No method here compares any value against the limits or resolves the keys.
Namespace DALDTOsSASE
Public Class DTOEscaloes
    Private _PK_Escalao As Integer
    Public Property PK_Escalao() As Integer
        Get
            Return _PK_Escalao
        End Get
        Set(Value As Integer)
            _PK_Escalao = Value
        End Set
    End Property

    ''' <summary>
    ''' FK_Escola, Ano_Lectivo and FK_NivelEnsino are plain integers. Nome_NivelEnsino is a separate
    ''' string that is not derived from FK_NivelEnsino.
    ''' </summary>
    Private _FK_Escola As Integer
    Public Property FK_Escola() As Integer
        Get
            Return _FK_Escola
        End Get
        Set(Value As Integer)
            _FK_Escola = Value
        End Set
    End Property

    Private _Ano_Lectivo As Integer
    Public Property Ano_Lectivo() As Integer
        Get
            Return _Ano_Lectivo
        End Get
        Set(Value As Integer)
            _Ano_Lectivo = Value
        End Set
    End Property

    Private _FK_NivelEnsino As Integer
    Public Property FK_NivelEnsino() As Integer
        Get
            Return _FK_NivelEnsino
        End Get
        Set(Value As Integer)
            _FK_NivelEnsino = Value
        End Set
    End Property

    Private _Nome_NivelEnsino As String
    Public Property Nome_NivelEnsino() As String
        Get
            Return _Nome_NivelEnsino
        End Get
        Set(Value As String)
            _Nome_NivelEnsino = Value
        End Set
    End Property

    Private _Abreviatura_Escalao As String
    Public Property Abreviatura_Escalao() As String
        Get
            Return _Abreviatura_Escalao
        End Get
        Set(Value As String)
            _Abreviatura_Escalao = Value
        End Set
    End Property


    Private _Descricao_Escalao As String
    Public Property Descricao_Escalao() As String
        Get
            Return _Descricao_Escalao
        End Get
        Set(Value As String)
            _Descricao_Escalao = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing enforces Limite_Minimo &lt;= Limite_Maximo: a minimum of 500.5 with a maximum of 300
    ''' is stored as given. Whether the bounds are inclusive is not decided in this class.
    ''' </summary>
    Private _Limite_Minimo As Double
    Public Property Limite_Minimo() As Double
        Get
            Return _Limite_Minimo
        End Get
        Set(Value As Double)
            _Limite_Minimo = Value
        End Set
    End Property

    Private _Limite_Maximo As Double
    Public Property Limite_Maximo() As Double
        Get
            Return _Limite_Maximo
        End Get
        Set(Value As Double)
            _Limite_Maximo = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only, not used for sorting here, and two escaloes may share the same value.
    ''' </summary>
    Private _Ordem_Escalao As Integer
    Public Property Ordem_Escalao() As Integer
        Get
            Return _Ordem_Escalao
        End Get
        Set(Value As Integer)
            _Ordem_Escalao = Value
        End Set
    End Property

    ''' <summary>
    ''' An independent flag that does not change how the limits are stored.
    ''' </summary>
    Private _Escalao_Deficientes As Boolean
    Public Property Escalao_Deficientes As Boolean
        Get
            Return _Escalao_Deficientes
        End Get
        Set(value As Boolean)
            _Escalao_Deficientes = value
        End Set
    End Property

    ''' <summary>
    ''' LimiteMinimo_Inicial and LimiteMaximo_Inicial are separate from Limite_Minimo and
    ''' Limite_Maximo. Editing the current limits leaves these initial values untouched, so both
    ''' pairs stay available after a change.
    ''' </summary>
    Private _LimiteMinimo_Inicial As Double
    Public Property LimiteMinimo_Inicial As Double
        Get
            Return _LimiteMinimo_Inicial
        End Get
        Set(value As Double)
            _LimiteMinimo_Inicial = value
        End Set
    End Property

    Private _LimiteMaximo_Inicial As Double
    Public Property LimiteMaximo_Inicial As Double
        Get
            Return _LimiteMaximo_Inicial
        End Get
        Set(value As Double)
            _LimiteMaximo_Inicial = value
        End Set
    End Property

    ''' <summary>
    ''' An integer code held beside PK_Escalao. DTOCandidatura has a property of the same name, but
    ''' nothing here links the two.
    ''' </summary>
    Private _Escalao_AbonoFamilia As Integer
    Public Property Escalao_AbonoFamilia As Integer
        Get
            Return _Escalao_AbonoFamilia
        End Get
        Set(value As Integer)
            _Escalao_AbonoFamilia = value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag set by the constructor. The class itself does not act on it.
    ''' </summary>
    Private _Escalao_Disponivel As Boolean
    Public Property Escalao_Disponivel As Boolean
        Get
            Return _Escalao_Disponivel
        End Get
        Set(value As Boolean)
            _Escalao_Disponivel = value
        End Set
    End Property

    ''' <summary>
    ''' Fifteen positional parameters with same-typed neighbours: LimiteMinimo with LimiteMaximo,
    ''' and LimiteMinimoInicial with LimiteMaximoInicial. Swapping either pair compiles and stores
    ''' the bounds reversed.
    ''' </summary>
    Public Sub New(PKEscalao As Integer, FKEscola As Integer, AnoLectivo As Integer, FKNivelEnsino As Integer, NomeNivelEnsino As String, AbreviaturaEscalao As String, DescricaoEscalao As String, LimiteMinimo As Double, LimiteMaximo As Double, OrdemEscalao As Integer, EscalaoDeficientes As Boolean, LimiteMinimoInicial As Double, LimiteMaximoInicial As Double, EscalaoAbonoFamilia As Integer, EscalaoDisponivel As Boolean)
        _PK_Escalao = PKEscalao
        _FK_Escola = FKEscola
        _Ano_Lectivo = AnoLectivo
        _FK_NivelEnsino = FKNivelEnsino
        _Nome_NivelEnsino = NomeNivelEnsino
        _Abreviatura_Escalao = AbreviaturaEscalao
        _Descricao_Escalao = DescricaoEscalao
        _Limite_Minimo = LimiteMinimo
        _Limite_Maximo = LimiteMaximo
        _Ordem_Escalao = OrdemEscalao
        _Escalao_Deficientes = EscalaoDeficientes
        _LimiteMinimo_Inicial = LimiteMinimoInicial
        _LimiteMaximo_Inicial = LimiteMaximoInicial
        _Escalao_AbonoFamilia = EscalaoAbonoFamilia
        _Escalao_Disponivel = EscalaoDisponivel
    End Sub
End Class
End Namespace
