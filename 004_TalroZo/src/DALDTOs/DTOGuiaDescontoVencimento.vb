' Holds one guia record for a desconto together with its FF values, desconto labels and email
' data, all filled by one positional constructor call. The core guia fields are private fields
' behind explicit properties. The FF values, labels and email data are public auto-properties
' whose names begin with an underscore. The class has no logic: each value is stored exactly as
' passed, with no validation, so callers must keep ranges, formats and agreement between fields.
Imports TalroZo.DALDTOsPESSOAL

Namespace DALDTOs
Public Class DTOGuiaDescontoVencimento

    ''' <summary>
    ''' There are three groups of four FF values: plain, D and ND. Each group runs in the order 111,
    ''' 123, 242, 153, which is not numeric order, and the constructor takes them in that same
    ''' order.
    ''' </summary>
    Property _FF111Valor As Double
    Property _FF123Valor As Double
    Property _FF242Valor As Double
    Property _FF153Valor As Double
    Property _SiglaDesconto As String
    Property _DescricaoDesconto As String
    Property _OrdemDesconto As Integer
    Property _FF111ValorD As Double
    Property _FF123ValorD As Double
    Property _FF242ValorD As Double
    Property _FF153ValorD As Double
    Property _FF111ValorND As Double
    Property _FF123ValorND As Double
    Property _FF242ValorND As Double
    Property _FF153ValorND As Double
    ''' <summary>
    ''' This is an Integer, not a Boolean, and the class gives its value no meaning; it is 0 unless
    ''' set.
    ''' </summary>
    Property _GuiaExportadaIGEFENoMes As Integer
    Property _TipoRendimentoIRS As String
    Property _EmailEntidadeGuia As String
    Property _FKPessoalDesconto As Integer
    ''' <summary>
    ''' The caller's list reference is kept rather than copied, so changes made through either
    ''' reference are seen by both. Nothing is accepted here and left as Nothing.
    ''' </summary>
    Property _ListaAnexosEmail As List(Of DTOEmailGuiaVencimentoAnexos)

    ''' <summary>
    ''' The explicit properties only read and write the private fields declared below, which VB
    ''' allows after their use. The constructor writes those fields directly rather than through
    ''' these setters.
    ''' </summary>
    Public Property PK_GuiaDescontoVencimento() As Integer
        Get
            Return _PK_GuiaDescontoVencimento
        End Get
        Set(ByVal value As Integer)
            _PK_GuiaDescontoVencimento = value
        End Set
    End Property
    Public Property FK_Desconto() As Integer
        Get
            Return _FK_Desconto
        End Get
        Set(ByVal value As Integer)
            _FK_Desconto = value
        End Set
    End Property
    Public Property Tipo_Desconto() As Integer
        Get
            Return _Tipo_Desconto
        End Get
        Set(ByVal value As Integer)
            _Tipo_Desconto = value
        End Set
    End Property
    Public Property Descricao_Guia() As String
        Get
            Return _Descricao_Guia
        End Get
        Set(ByVal value As String)
            _Descricao_Guia = value
        End Set
    End Property
    ''' <summary>
    ''' Dates are kept as strings, so nothing is parsed, format-checked or culture-converted here.
    ''' Ordering them as text matches date order only if every caller uses the same sortable format.
    ''' </summary>
    Public Property Data_Guia() As String
        Get
            Return _Data_Guia
        End Get
        Set(ByVal value As String)
            _Data_Guia = value
        End Set
    End Property
    Public Property Numero_Guia() As Integer
        Get
            Return _Numero_Guia
        End Get
        Set(ByVal value As Integer)
            _Numero_Guia = value
        End Set
    End Property
    ''' <summary>
    ''' Because this is a Double, sums of these values can carry binary rounding error; for example,
    ''' 0.1 + 0.2 gives 0.30000000000000004.
    ''' </summary>
    Public Property Valor_Guia() As Double
        Get
            Return _Valor_Guia
        End Get
        Set(ByVal value As Double)
            _Valor_Guia = value
        End Set
    End Property
    Public Property Data_Pagamento() As String
        Get
            Return _Data_Pagamento
        End Get
        Set(ByVal value As String)
            _Data_Pagamento = value
        End Set
    End Property
    Public Property Registo_Manual() As Boolean
        Get
            Return _Registo_Manual
        End Get
        Set(ByVal value As Boolean)
            _Registo_Manual = value
        End Set
    End Property

    Private _PK_GuiaDescontoVencimento As Integer
    Private _FK_Desconto As Integer
    Private _Tipo_Desconto As Integer
    Private _Descricao_Guia As String
    Private _Data_Guia As String
    Private _Numero_Guia As Integer
    Private _Valor_Guia As Double
    Private _Data_Pagamento As String
    Private _Registo_Manual As Boolean

    ''' <summary>
    ''' Every field is set positionally from 29 parameters, many of them adjacent Doubles or
    ''' Strings. Swapping two of the same type compiles without warning and stores the values in the
    ''' wrong fields. Named arguments such as FF111ValorD:= make the mapping explicit at the call
    ''' site.
    ''' </summary>
    Public Sub New(ByVal PKGuiaDescontoVencimento As Integer, ByVal FKDesconto As Integer, ByVal TipoDesconto As Integer, ByVal DescricaoGuia As String, ByVal DataGuia As String, ByVal NumeroGuia As Integer, ByVal ValorGuia As Double, ByVal DataPagamento As String, ByVal RegistoManual As Boolean, ByVal FF111Valor As Double, ByVal FF123Valor As Double, ByVal FF242Valor As Double, ByVal FF153Valor As Double, ByVal SiglaDesconto As String, ByVal DescricaoDesconto As String, ByVal OrdemDesconto As Integer, ByVal FF111ValorD As Double, ByVal FF123ValorD As Double, ByVal FF242ValorD As Double, ByVal FF153ValorD As Double, ByVal FF111ValorND As Double, ByVal FF123ValorND As Double, ByVal FF242ValorND As Double, ByVal FF153ValorND As Double, ByVal GuiaExportadaIGEFENoMes As Integer, ByVal TipoRendimentoIRS As String, ByVal EmailEntidadeGuia As String, ByVal FKPessoalDesconto As Integer, ByVal ListaAnexosEmail As List(Of DTOEmailGuiaVencimentoAnexos))
        _PK_GuiaDescontoVencimento = PKGuiaDescontoVencimento
        _FK_Desconto = FKDesconto
        _Tipo_Desconto = TipoDesconto
        _Descricao_Guia = DescricaoGuia
        _Data_Guia = DataGuia
        _Numero_Guia = NumeroGuia
        _Valor_Guia = ValorGuia
        _Data_Pagamento = DataPagamento
        _Registo_Manual = RegistoManual
        ' From here on, assignments go through the public auto-property setters, unlike the lines
        ' above, which write private fields.
        _FF111Valor = FF111Valor
        _FF123Valor = FF123Valor
        _FF242Valor = FF242Valor
        _FF153Valor = FF153Valor
        _SiglaDesconto = SiglaDesconto
        _DescricaoDesconto = DescricaoDesconto
        _OrdemDesconto = OrdemDesconto
        _FF111ValorD = FF111ValorD
        _FF123ValorD = FF123ValorD
        _FF242ValorD = FF242ValorD
        _FF153ValorD = FF153ValorD
        _FF111ValorND = FF111ValorND
        _FF123ValorND = FF123ValorND
        _FF242ValorND = FF242ValorND
        _FF153ValorND = FF153ValorND
        _GuiaExportadaIGEFENoMes = GuiaExportadaIGEFENoMes
        _TipoRendimentoIRS = TipoRendimentoIRS
        _EmailEntidadeGuia = EmailEntidadeGuia
        _FKPessoalDesconto = FKPessoalDesconto
        _ListaAnexosEmail = ListaAnexosEmail
    End Sub
End Class
End Namespace
