' Holds one discount record as a flat set of values passed between the data layer and its callers.
' Every value comes in through the single nineteen-argument constructor and stays readable and
' writable through public properties afterwards. Nothing is validated, computed or looked up here,
' so the class keeps no invariants of its own. Most values sit in private fields behind
' hand-written properties, while the last three are auto-implemented properties.
Namespace DALDTOs
    ''' <summary>
    ''' The only constructor takes arguments, so the class has no parameterless constructor. Code
    ''' that creates it must supply all nineteen values in order, and New DTODescontos() with no
    ''' arguments will not compile.
    ''' </summary>
    Public Class DTODescontos
        ''' <summary>
        ''' These private fields back the hand-written properties below. The constructor writes them
        ''' directly, so a getter returns whatever the constructor or its setter last stored.
        ''' </summary>
        Private _PK_Desconto As Integer
        Private _Abreviatura As String
        Private _Desconto As String
        Private _NumConta As String
        Private _Morada As String
        Private _Morada2 As String
        ''' <summary>
        ''' _FK_CodigoPostal and _Codigo_Postal are stored side by side with no link between them,
        ''' so changing one through its property leaves the other as it was.
        ''' </summary>
        Private _FK_CodigoPostal As Integer
        Private _Codigo_Postal As String
        Private _TipoDesconto As Integer
        Private _NomeGeral As String
        Private _NumCF As String
        Private _Ordem As Integer
        Private _Email As String
        ''' <summary>
        ''' _Desconta_ValorPerc is kept as raw text and _Valor_Descontar as a Double. This class
        ''' never reads one to interpret the other, so it applies no amount or percentage.
        ''' </summary>
        Private _Desconta_ValorPerc As String
        Private _Valor_Descontar As Double
        ''' <summary>
        ''' _Casas_Arredondar is only stored: no rounding happens in this class and no range is
        ''' enforced, so zero or negative values pass through unchanged.
        ''' </summary>
        Private _Casas_Arredondar As Integer
        ''' <summary>
        ''' Unlike the values above, these three are auto-implemented properties with no
        ''' hand-written field. Their public names keep the leading underscore, so callers write
        ''' obj._BICSwift.
        ''' </summary>
        Public Property _ClassifPOC_D As String
        Public Property _ClassifPOC_ND As String
        Public Property _BICSwift As String

        ''' <summary>
        ''' Each hand-written property only returns or replaces its private field. None validates,
        ''' trims or converts, so Nothing strings and any integer are accepted.
        ''' </summary>
        Public Property PK_Desconto() As Integer
            Get
                Return _PK_Desconto
            End Get
            Set(ByVal value As Integer)
                _PK_Desconto = value
            End Set
        End Property

        Public Property Abreviatura() As String
            Get
                Return _Abreviatura
            End Get
            Set(ByVal value As String)
                _Abreviatura = value
            End Set
        End Property

        Public Property Desconto() As String
            Get
                Return _Desconto
            End Get
            Set(ByVal value As String)
                _Desconto = value
            End Set
        End Property

        ''' <summary>
        ''' NumConta receives the constructor argument named NIB, so that value is read back through
        ''' NumConta.
        ''' </summary>
        Public Property NumConta() As String
            Get
                Return _NumConta
            End Get
            Set(ByVal value As String)
                _NumConta = value
            End Set
        End Property

        Public Property Morada() As String
            Get
                Return _Morada
            End Get
            Set(ByVal value As String)
                _Morada = value
            End Set
        End Property

        Public Property Morada2() As String
            Get
                Return _Morada2
            End Get
            Set(ByVal value As String)
                _Morada2 = value
            End Set
        End Property

        Public Property FK_CodigoPostal() As Integer
            Get
                Return _FK_CodigoPostal
            End Get
            Set(ByVal value As Integer)
                _FK_CodigoPostal = value
            End Set
        End Property

        Public Property Codigo_Postal() As String
            Get
                Return _Codigo_Postal
            End Get
            Set(ByVal value As String)
                _Codigo_Postal = value
            End Set
        End Property

        ''' <summary>
        ''' TipoDesconto is a plain Integer with no enumeration behind it in this class, so any
        ''' number is accepted.
        ''' </summary>
        Public Property TipoDesconto() As Integer
            Get
                Return _TipoDesconto
            End Get
            Set(ByVal value As Integer)
                _TipoDesconto = value
            End Set
        End Property

        Public Property NumCF() As String
            Get
                Return _NumCF
            End Get
            Set(ByVal value As String)
                _NumCF = value
            End Set
        End Property

        Public Property NomeGeral() As String
            Get
                Return _NomeGeral
            End Get
            Set(ByVal value As String)
                _NomeGeral = value
            End Set
        End Property

        ''' <summary>
        ''' Ordem is stored only; this class does no sorting, and duplicate Ordem values across
        ''' instances are not detected.
        ''' </summary>
        Public Property Ordem() As Integer
            Get
                Return _Ordem
            End Get
            Set(ByVal value As Integer)
                _Ordem = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return _Email
            End Get
            Set(ByVal value As String)
                _Email = value
            End Set
        End Property

        Public Property Desconta_ValorPerc() As String
            Get
                Return _Desconta_ValorPerc
            End Get
            Set(ByVal value As String)
                _Desconta_ValorPerc = value
            End Set
        End Property

        Public Property Valor_Descontar() As Double
            Get
                Return _Valor_Descontar
            End Get
            Set(ByVal value As Double)
                _Valor_Descontar = value
            End Set
        End Property

        Public Property Casas_Arredondar() As Integer
            Get
                Return _Casas_Arredondar
            End Get
            Set(ByVal value As Integer)
                _Casas_Arredondar = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments are positional and several neighbours share a type. AbrevDesconto,
        ''' NomeDesconto, NIB, MoradaDesconto and Morada2Desconto are all strings, so swapping two
        ''' of them compiles and stores values in the wrong properties.
        ''' </summary>
        Public Sub New(ByVal PKDesconto As Integer,
                               ByVal AbrevDesconto As String,
                               ByVal NomeDesconto As String,
                               ByVal NIB As String,
                               ByVal MoradaDesconto As String,
                               ByVal Morada2Desconto As String,
                               ByVal FKCodigoPostal As Integer,
                               ByVal CodigoPostal As String,
                               ByVal TipoDesc As Integer,
                               ByVal NomeGeralDesconto As String,
                               ByVal CF As String,
                               ByVal OrdemDesconto As Integer,
                               ByVal EmailDesconto As String,
                               ByVal DescontaValorPerc As String,
                               ByVal ValorDescontar As Double,
                               ByVal CasasArredondar As Integer,
                               ByVal ClassifPOCD As String,
                               ByVal ClassifPOCND As String,
                               ByVal BICSwift As String)

            ' Writing the fields directly skips the setters, so any rule placed in a setter would
            ' not apply to values supplied here.
            _PK_Desconto = PKDesconto
            _Abreviatura = AbrevDesconto
            _Desconto = NomeDesconto
            _NumConta = NIB
            _Morada = MoradaDesconto
            _Morada2 = Morada2Desconto
            _FK_CodigoPostal = FKCodigoPostal
            _Codigo_Postal = CodigoPostal
            _TipoDesconto = TipoDesc
            _NomeGeral = NomeGeralDesconto
            _NumCF = CF
            _Ordem = OrdemDesconto
            _Email = EmailDesconto
            _Desconta_ValorPerc = DescontaValorPerc
            _Valor_Descontar = ValorDescontar
            _Casas_Arredondar = CasasArredondar
            ' The three auto-implemented properties are set through their names, so their starting
            ' values also come from this constructor.
            _ClassifPOC_D = ClassifPOCD
            _ClassifPOC_ND = ClassifPOCND
            _BICSwift = BICSwift
        End Sub

    End Class
End Namespace
