Namespace DALDTOs
''' <summary>
''' Plain mutable holder. Every property stores and returns its value without checks, so ranges,
''' formats and agreement between fields are left to the code that fills and reads it. Value-type
''' fields start at their defaults: 0, False or 01/01/0001.
''' </summary>
Public Class DTODadosFichaBiografica

#Region "PrDTODados"
    ''' <summary>
    ''' Integer, so it starts at 0. An instance created with New and never filled reports
    ''' IdFuncionario 0, and that cannot be told apart from a record deliberately given id 0.
    ''' </summary>
    Private _IdFuncionario As Integer
    ''' <summary>
    ''' The getter and setter only pass the value through _IdFuncionario. No other member reads it,
    ''' so two instances holding the same IdFuncionario are not detected here.
    ''' </summary>
    Public Property IdFuncionario() As Integer
        Get
            Return _IdFuncionario
        End Get
        Set(ByVal Value As Integer)
            _IdFuncionario = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, so the largest process number it can hold is 2,147,483,647, and a record that was
    ''' never filled reads 0.
    ''' </summary>
    Private _NumProc As Integer
    Public Property NumProc() As Integer
        Get
            Return _NumProc
        End Get
        Set(ByVal Value As Integer)
            ' The setter has no lower bound, so a negative number such as -5 is stored and
            ' returned unchanged.
            _NumProc = Value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as Nothing rather than an empty string, so calling members such as
    ''' Length or Trim on an unset value throws NullReferenceException.
    ''' </summary>
    Private _Nome As String
    ''' <summary>
    ''' VB's = operator treats Nothing and "" as equal, so Nome = "" is True for an unset name even
    ''' though Nome.Length would throw. String.IsNullOrEmpty covers both cases in one test.
    ''' </summary>
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal Value As String)
            _Nome = Value
        End Set
    End Property

    Private _Docente As String
    ''' <summary>
    ''' Docente is a String, not a Boolean, so any text is kept as given. Whether = treats "s" and
    ''' "S" as equal depends on the project's Option Compare setting, not on this class.
    ''' </summary>
    Public Property Docente() As String
        Get
            Return _Docente
        End Get
        Set(ByVal Value As String)
            _Docente = Value
        End Set
    End Property

    Private _Vinc As String
    ''' <summary>
    ''' Vinc keeps surrounding spaces because nothing trims it. "A " and "A" therefore remain
    ''' different values when compared.
    ''' </summary>
    Public Property Vinc() As String
        Get
            Return _Vinc
        End Get
        Set(ByVal Value As String)
            _Vinc = Value
        End Set
    End Property

    Private _TipoContrato As String
    ''' <summary>
    ''' TipoContrato is free text with no list of allowed values here. A misspelt value is stored
    ''' just like a correct one.
    ''' </summary>
    Public Property TipoContrato() As String
        Get
            Return _TipoContrato
        End Get
        Set(ByVal Value As String)
            _TipoContrato = Value
        End Set
    End Property

    Private _Sexo As String
    ''' <summary>
    ''' The string has no length limit, so a single letter and a whole word are both accepted.
    ''' Callers comparing Sexo must agree on one form themselves.
    ''' </summary>
    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal Value As String)
            _Sexo = Value
        End Set
    End Property

    Private _CategoriaProfissional As String
    Public Property CategoriaProfissional() As String
        Get
            Return _CategoriaProfissional
        End Get
        Set(ByVal Value As String)
            _CategoriaProfissional = Value
        End Set
    End Property

    Private _GR As String
    ''' <summary>
    ''' GR is kept exactly as assigned, with no trimming or case change applied by the setter.
    ''' </summary>
    Public Property GR() As String
        Get
            Return _GR
        End Get
        Set(ByVal Value As String)
            _GR = Value
        End Set
    End Property

    Private _CodGrupo As Integer
    ''' <summary>
    ''' CodGrupo starts at 0. A record whose group was never set reads 0, not Nothing, because
    ''' Integer cannot hold Nothing.
    ''' </summary>
    Public Property CodGrupo() As Integer
        Get
            Return _CodGrupo
        End Get
        Set(ByVal Value As Integer)
            _CodGrupo = Value
        End Set
    End Property

    Private _Tabela As Double
    ''' <summary>
    ''' Tabela is a Double. ToString uses the current culture, so 1.5 may be written as "1,5" under
    ''' a Portuguese culture, and parsing that text back needs the same culture.
    ''' </summary>
    Public Property Tabela() As Double
        Get
            Return _Tabela
        End Get
        Set(ByVal Value As Double)
            _Tabela = Value
        End Set
    End Property

    Private _Habilit As String
    Public Property Habilit() As String
        Get
            Return _Habilit
        End Get
        Set(ByVal Value As String)
            _Habilit = Value
        End Set
    End Property

    Private _HorasSemanais As Double
    ''' <summary>
    ''' HorasSemanais and HorarioCompleto are stored apart, and neither is checked against the
    ''' other. If a caller divides by HorarioCompleto while it is still 0, Double arithmetic gives
    ''' Infinity (20 / 0) or NaN (0 / 0) rather than throwing.
    ''' </summary>
    Public Property HorasSemanais() As Double
        Get
            Return _HorasSemanais
        End Get
        Set(ByVal Value As Double)
            _HorasSemanais = Value
        End Set
    End Property

    Private _HorarioCompleto As Double
    Public Property HorarioCompleto() As Double
        Get
            Return _HorarioCompleto
        End Get
        Set(ByVal Value As Double)
            _HorarioCompleto = Value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type and cannot be Nothing. If never assigned it holds 01/01/0001 00:00:00,
    ''' so a missing birth date and that default look the same. The same holds for every Date
    ''' property below.
    ''' </summary>
    Private _DATA_NAS As Date
    ''' <summary>
    ''' A Date also carries a time of day. A value of 10/05/1980 00:00 and one of 10/05/1980 14:30
    ''' compare as unequal, so compare DATA_NAS.Date when only the day matters.
    ''' </summary>
    Public Property DATA_NAS() As Date
        Get
            Return _DATA_NAS
        End Get
        Set(ByVal Value As Date)
            _DATA_NAS = Value
        End Set
    End Property

    Private _Morada As String
    Public Property Morada() As String
        Get
            Return _Morada
        End Get
        Set(ByVal Value As String)
            _Morada = Value
        End Set
    End Property

    Private _CP3 As String
    ''' <summary>
    ''' CP3 and Codigo are separate strings that nothing here joins or pads. A value such as "45"
    ''' stays two characters, and building a full postal text is left to callers.
    ''' </summary>
    Public Property CP3() As String
        Get
            Return _CP3
        End Get
        Set(ByVal Value As String)
            _CP3 = Value
        End Set
    End Property

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Localidade As String
    ''' <summary>
    ''' Localidade is stored verbatim, and nothing checks it against CP3 or Codigo.
    ''' </summary>
    Public Property Localidade() As String
        Get
            Return _Localidade
        End Get
        Set(ByVal Value As String)
            _Localidade = Value
        End Set
    End Property

    Private _Telef As String
    ''' <summary>
    ''' As a String, Telef keeps a leading "+", inner spaces and leading zeros. Converting it to a
    ''' number would lose all three.
    ''' </summary>
    Public Property Telef() As String
        Get
            Return _Telef
        End Get
        Set(ByVal Value As String)
            _Telef = Value
        End Set
    End Property

    Private _Telemovel As String
    ''' <summary>
    ''' Telemovel and Telef are independent, so either, both or neither may be filled.
    ''' </summary>
    Public Property Telemovel() As String
        Get
            Return _Telemovel
        End Get
        Set(ByVal Value As String)
            _Telemovel = Value
        End Set
    End Property

    Private _Email As String
    ''' <summary>
    ''' Email has no format check, so any text is accepted, including text without "@".
    ''' </summary>
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property

    ''' <summary>
    ''' TipoIdentificacao, TipoBI and DescrIdentificacao are set independently, and this class does
    ''' not keep them consistent.
    ''' </summary>
    Private _TipoIdentificacao As Integer
    ''' <summary>
    ''' Integer defaulting to 0, so an unset identification type and one explicitly set to 0 read
    ''' the same.
    ''' </summary>
    Public Property TipoIdentificacao() As Integer
        Get
            Return _TipoIdentificacao
        End Get
        Set(ByVal Value As Integer)
            _TipoIdentificacao = Value
        End Set
    End Property


    Private _TipoBI As String
    Public Property TipoBI() As String
        Get
            Return _TipoBI
        End Get
        Set(ByVal Value As String)
            _TipoBI = Value
        End Set
    End Property

    Private _DescrIdentificacao As String
    Public Property DescrIdentificacao() As String
        Get
            Return _DescrIdentificacao
        End Get
        Set(ByVal Value As String)
            _DescrIdentificacao = Value
        End Set
    End Property

    Private _ArquivoDescr As String
    ''' <summary>
    ''' ArquivoDescr is free text, and the setter does not relate it to TipoIdentificacao or
    ''' DescrIdentificacao.
    ''' </summary>
    Public Property ArquivoDescr() As String
        Get
            Return _ArquivoDescr
        End Get
        Set(ByVal Value As String)
            _ArquivoDescr = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no check that DATA_VAL falls after DATA_EMI, and either may still be the 01/01/0001
    ''' default.
    ''' </summary>
    Private _DATA_EMI As Date
    ''' <summary>
    ''' To tell whether DATA_EMI was ever set, compare it with Date.MinValue, which equals the
    ''' 01/01/0001 00:00:00 default.
    ''' </summary>
    Public Property DATA_EMI() As Date
        Get
            Return _DATA_EMI
        End Get
        Set(ByVal Value As Date)
            _DATA_EMI = Value
        End Set
    End Property

    Private _DATA_VAL As Date
    Public Property DATA_VAL() As Date
        Get
            Return _DATA_VAL
        End Get
        Set(ByVal Value As Date)
            _DATA_VAL = Value
        End Set
    End Property

    Private _CF As Integer
    ''' <summary>
    ''' CF is an Integer. With VB's default overflow checking, arithmetic such as 2,147,483,647 + 1
    ''' on it throws OverflowException instead of wrapping.
    ''' </summary>
    Public Property CF() As Integer
        Get
            Return _CF
        End Get
        Set(ByVal Value As Integer)
            _CF = Value
        End Set
    End Property

    Private _CONSBF As String
    ''' <summary>
    ''' CONSBF and REPFIN are plain strings that are set independently. The class does not restrict
    ''' them to any set of values.
    ''' </summary>
    Public Property CONSBF() As String
        Get
            Return _CONSBF
        End Get
        Set(ByVal Value As String)
            _CONSBF = Value
        End Set
    End Property

    Private _REPFIN As String
    Public Property REPFIN() As String
        Get
            Return _REPFIN
        End Get
        Set(ByVal Value As String)
            _REPFIN = Value
        End Set
    End Property

    Private _EstadoCivil As String
    ''' <summary>
    ''' EstadoCivil is free text, so "Casado" and "casado" are stored as distinct values.
    ''' </summary>
    Public Property EstadoCivil() As String
        Get
            Return _EstadoCivil
        End Get
        Set(ByVal Value As String)
            _EstadoCivil = Value
        End Set
    End Property

    Private _NUMTIT As Integer
    ''' <summary>
    ''' NUMTIT and NUMFIL are Integers with no range check, so negative counts are accepted and both
    ''' start at 0.
    ''' </summary>
    Public Property NUMTIT() As Integer
        Get
            Return _NUMTIT
        End Get
        Set(ByVal Value As Integer)
            _NUMTIT = Value
        End Set
    End Property

    Private _NUMFIL As Integer
    Public Property NUMFIL() As Integer
        Get
            Return _NUMFIL
        End Get
        Set(ByVal Value As Integer)
            _NUMFIL = Value
        End Set
    End Property

    Private _DECDEF As String
    ''' <summary>
    ''' DECDEF is text while NFILDEF is an Integer. Nothing ties NFILDEF to DECDEF or to NUMFIL, so
    ''' an NFILDEF larger than NUMFIL is stored as is.
    ''' </summary>
    Public Property DECDEF() As String
        Get
            Return _DECDEF
        End Get
        Set(ByVal Value As String)
            _DECDEF = Value
        End Set
    End Property

    Private _NFILDEF As Integer
    Public Property NFILDEF() As Integer
        Get
            Return _NFILDEF
        End Get
        Set(ByVal Value As Integer)
            _NFILDEF = Value
        End Set
    End Property


    Private _ABONOS As Double
    ''' <summary>
    ''' ABONOS starts at 0.0, so an amount that was never set and a real zero look the same.
    ''' </summary>
    Public Property ABONOS() As Double
        Get
            Return _ABONOS
        End Get
        Set(ByVal Value As Double)
            _ABONOS = Value
        End Set
    End Property

    Private _ESCALAO_SF As Double
    ''' <summary>
    ''' ESCALAO_SF is a Double while ESCALAO is a String. Comparing them needs a conversion, and
    ''' CDbl("") throws InvalidCastException when ESCALAO is empty.
    ''' </summary>
    Public Property ESCALAO_SF() As Double
        Get
            Return _ESCALAO_SF
        End Get
        Set(ByVal Value As Double)
            _ESCALAO_SF = Value
        End Set
    End Property

    Private _TAXAIRS As Double
    ''' <summary>
    ''' Nothing here fixes the scale of TAXAIRS. The class cannot tell a fraction such as 0.1 from a
    ''' percentage such as 10, so readers and writers must agree on one.
    ''' </summary>
    Public Property TAXAIRS() As Double
        Get
            Return _TAXAIRS
        End Get
        Set(ByVal Value As Double)
            _TAXAIRS = Value
        End Set
    End Property

    Private _CAIXA_ME As Double
    ''' <summary>
    ''' CAIXA_ME and CAIXA_MF are separate Doubles. No total of the two is kept or recalculated when
    ''' either changes.
    ''' </summary>
    Public Property CAIXA_ME() As Double
        Get
            Return _CAIXA_ME
        End Get
        Set(ByVal Value As Double)
            _CAIXA_ME = Value
        End Set
    End Property


    Private _CAIXA_MF As Double
    Public Property CAIXA_MF() As Double
        Get
            Return _CAIXA_MF
        End Get
        Set(ByVal Value As Double)
            _CAIXA_MF = Value
        End Set
    End Property

    Private _NUMASSP As Double
    ''' <summary>
    ''' NUMASSP is a Double, which holds whole numbers exactly only up to 9,007,199,254,740,992.
    ''' Assigning 9,007,199,254,740,993 reads back as 9,007,199,254,740,992.
    ''' </summary>
    Public Property NUMASSP() As Double
        Get
            Return _NUMASSP
        End Get
        Set(ByVal Value As Double)
            _NUMASSP = Value
        End Set
    End Property

    Private _ESCALAO As String
    ''' <summary>
    ''' As a String, "3" and "03" are different ESCALAO values even though they convert to the same
    ''' number.
    ''' </summary>
    Public Property ESCALAO() As String
        Get
            Return _ESCALAO
        End Get
        Set(ByVal Value As String)
            _ESCALAO = Value
        End Set
    End Property

    ''' <summary>
    ''' Vencimento and ABONOS are Double, so decimal amounts are binary approximations. For example,
    ''' 0.1 + 0.2 gives 0.30000000000000004, so round before display and compare amounts with a
    ''' tolerance.
    ''' </summary>
    Private _Vencimento As Double
    Public Property Vencimento() As Double
        Get
            Return _Vencimento
        End Get
        Set(ByVal Value As Double)
            _Vencimento = Value
        End Set
    End Property

    Private _BANCO As String
    ''' <summary>
    ''' BANCO and BALCAO are independent strings, and nothing here checks them against NIB or IBAN.
    ''' </summary>
    Public Property BANCO() As String
        Get
            Return _BANCO
        End Get
        Set(ByVal Value As String)
            _BANCO = Value
        End Set
    End Property

    Private _BALCAO As String
    Public Property BALCAO() As String
        Get
            Return _BALCAO
        End Get
        Set(ByVal Value As String)
            _BALCAO = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String, so leading zeros survive. Converting it to a number would turn 0012 into
    ''' 12.
    ''' </summary>
    Private _NIB As String
    Public Property NIB() As String
        Get
            Return _NIB
        End Get
        Set(ByVal Value As String)
            _NIB = Value
        End Set
    End Property


    Private _NUMEROADSE As String
    ''' <summary>
    ''' NUMEROADSE is a String, so leading zeros and separators are kept exactly as assigned.
    ''' </summary>
    Public Property NUMEROADSE() As String
        Get
            Return _NUMEROADSE
        End Get
        Set(ByVal Value As String)
            _NUMEROADSE = Value
        End Set
    End Property


    Private _NUMERO_CGA As String
    ''' <summary>
    ''' NUMERO_CGA is stored as text, with no length or digit check.
    ''' </summary>
    Public Property NUMERO_CGA() As String
        Get
            Return _NUMERO_CGA
        End Get
        Set(ByVal Value As String)
            _NUMERO_CGA = Value
        End Set
    End Property

    Private _NomeSindicato As String
    ''' <summary>
    ''' NomeSindicato and NUM_SINDIC are set separately. A number without a name, or a name without
    ''' a number, is accepted.
    ''' </summary>
    Public Property NomeSindicato() As String
        Get
            Return _NomeSindicato
        End Get
        Set(ByVal Value As String)
            _NomeSindicato = Value
        End Set
    End Property

    Private _NUM_SINDIC As String
    Public Property NUM_SINDIC() As String
        Get
            Return _NUM_SINDIC
        End Get
        Set(ByVal Value As String)
            _NUM_SINDIC = Value
        End Set
    End Property

    Private _NomeSeguro As String
    ''' <summary>
    ''' NomeSeguro is free text, and no other member refers to it.
    ''' </summary>
    Public Property NomeSeguro() As String
        Get
            Return _NomeSeguro
        End Get
        Set(ByVal Value As String)
            _NomeSeguro = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing orders DATAINIC, DATATC and DATASAI, so a DATASAI earlier than DATAINIC is accepted.
    ''' </summary>
    Private _DATAINIC As Date
    Public Property DATAINIC() As Date
        Get
            Return _DATAINIC
        End Get
        Set(ByVal Value As Date)
            _DATAINIC = Value
        End Set
    End Property

    Private _DATATC As Date
    ''' <summary>
    ''' DATATC starts at the 01/01/0001 default like the other dates and is only changed by its
    ''' setter.
    ''' </summary>
    Public Property DATATC() As Date
        Get
            Return _DATATC
        End Get
        Set(ByVal Value As Date)
            _DATATC = Value
        End Set
    End Property

    Private _SITUAC As String
    ''' <summary>
    ''' SITUAC is free text, so its values are defined by the code that fills it, not here.
    ''' </summary>
    Public Property SITUAC() As String
        Get
            Return _SITUAC
        End Get
        Set(ByVal Value As String)
            _SITUAC = Value
        End Set
    End Property

    Private _DATASAI As Date
    ''' <summary>
    ''' Subtracting dates gives a TimeSpan. With DATASAI unset and DATAINIC at 01/01/2000, DATASAI -
    ''' DATAINIC is about -730,119 days, so callers should test for Date.MinValue first.
    ''' </summary>
    Public Property DATASAI() As Date
        Get
            Return _DATASAI
        End Get
        Set(ByVal Value As Date)
            _DATASAI = Value
        End Set
    End Property

    Private _OBS As String
    ''' <summary>
    ''' OBS has no length limit here and may include line breaks, so display code must cope with
    ''' multi-line text.
    ''' </summary>
    Public Property OBS() As String
        Get
            Return _OBS
        End Get
        Set(ByVal Value As String)
            _OBS = Value
        End Set
    End Property

    ''' <summary>
    ''' IDEscalaoGrupo, ESCALAO and CodGrupo are separate values, and changing one leaves the others
    ''' as they were.
    ''' </summary>
    Private _IDEscalaoGrupo As Integer
    ''' <summary>
    ''' IDEscalaoGrupo starts at 0 and is only changed through its setter.
    ''' </summary>
    Public Property IDEscalaoGrupo() As Integer
        Get
            Return _IDEscalaoGrupo
        End Get
        Set(ByVal Value As Integer)
            _IDEscalaoGrupo = Value
        End Set
    End Property

    Private _Actividade As Integer
    ''' <summary>
    ''' Actividade is an Integer while Ativo is a Boolean, and neither is derived from the other.
    ''' </summary>
    Public Property Actividade() As Integer
        Get
            Return _Actividade
        End Get
        Set(ByVal Value As Integer)
            _Actividade = Value
        End Set
    End Property

    Private _SegurancaSocial As String
    ''' <summary>
    ''' SegurancaSocial is held as a String, which keeps any leading zeros.
    ''' </summary>
    Public Property SegurancaSocial() As String
        Get
            Return _SegurancaSocial
        End Get
        Set(ByVal Value As String)
            _SegurancaSocial = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String like NIB, which also keeps the letters that IBAN and SWIFT_BIC contain. No
    ''' format or check-digit validation happens here.
    ''' </summary>
    Private _IBAN As String
    Public Property IBAN() As String
        Get
            Return _IBAN
        End Get
        Set(ByVal Value As String)
            _IBAN = Value
        End Set
    End Property

    Private _SWIFT_BIC As String
    ''' <summary>
    ''' SWIFT_BIC keeps the case it was given, so "abcd" and "ABCD" differ under a binary string
    ''' comparison.
    ''' </summary>
    Public Property SWIFT_BIC() As String
        Get
            Return _SWIFT_BIC
        End Get
        Set(ByVal Value As String)
            _SWIFT_BIC = Value
        End Set
    End Property

    Private _TipoCCT As String
    ''' <summary>
    ''' TipoCCT, Servico, Quadro and NumCam are all plain strings with no validation or default
    ''' other than Nothing.
    ''' </summary>
    Public Property TipoCCT() As String
        Get
            Return _TipoCCT
        End Get
        Set(ByVal Value As String)
            _TipoCCT = Value
        End Set
    End Property

    Private _Servico As String
    Public Property Servico() As String
        Get
            Return _Servico
        End Get
        Set(ByVal Value As String)
            _Servico = Value
        End Set
    End Property

    Private _Quadro As String
    Public Property Quadro() As String
        Get
            Return _Quadro
        End Get
        Set(ByVal Value As String)
            _Quadro = Value
        End Set
    End Property

    Private _NumCam As String
    Public Property NumCam() As String
        Get
            Return _NumCam
        End Get
        Set(ByVal Value As String)
            _NumCam = Value
        End Set
    End Property

    ''' <summary>
    ''' Ativo is stored apart from Estado and SITUAC, and setting one does not update the others.
    ''' </summary>
    Private _Estado As String
    ''' <summary>
    ''' Estado is free text, and the setter accepts any value, including Nothing.
    ''' </summary>
    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(ByVal Value As String)
            _Estado = Value
        End Set
    End Property

    Private _Ativo As Boolean
    ''' <summary>
    ''' Ativo starts as False, so a freshly created instance reads as not active until the property
    ''' is set to True.
    ''' </summary>
    Public Property Ativo() As Boolean
        Get
            Return _Ativo
        End Get
        Set(ByVal Value As Boolean)
            _Ativo = Value
        End Set
    End Property

    ''' <summary>
    ''' The four flags PertenceEscola, PertenceZona, Destacado and Requisitado are independent, so
    ''' any combination can be stored, including all True. OndeEscola and OndeSituacao are not tied
    ''' to them either.
    ''' </summary>
    Private _PertenceEscola As Boolean
    ''' <summary>
    ''' PertenceEscola starts as False, as do PertenceZona, Destacado and Requisitado.
    ''' </summary>
    Public Property PertenceEscola() As Boolean
        Get
            Return _PertenceEscola
        End Get
        Set(ByVal Value As Boolean)
            _PertenceEscola = Value
        End Set
    End Property

    Private _PertenceZona As Boolean
    Public Property PertenceZona() As Boolean
        Get
            Return _PertenceZona
        End Get
        Set(ByVal Value As Boolean)
            _PertenceZona = Value
        End Set
    End Property

    Private _Destacado As Boolean
    Public Property Destacado() As Boolean
        Get
            Return _Destacado
        End Get
        Set(ByVal Value As Boolean)
            _Destacado = Value
        End Set
    End Property

    Private _Requisitado As Boolean
    Public Property Requisitado() As Boolean
        Get
            Return _Requisitado
        End Get
        Set(ByVal Value As Boolean)
            _Requisitado = Value
        End Set
    End Property

    Private _OndeEscola As String
    ''' <summary>
    ''' OndeEscola and OndeSituacao are strings that stay Nothing until assigned.
    ''' </summary>
    Public Property OndeEscola() As String
        Get
            Return _OndeEscola
        End Get
        Set(ByVal Value As String)
            _OndeEscola = Value
        End Set
    End Property

    Private _OndeSituacao As String
    Public Property OndeSituacao() As String
        Get
            Return _OndeSituacao
        End Get
        Set(ByVal Value As String)
            _OndeSituacao = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the caller's array reference and the getter returns that same array.
    ''' Changing the bytes of an assigned or returned array therefore changes this record's Foto
    ''' too. It is Nothing when no photo was set.
    ''' </summary>
    Private _Foto As Byte()
    ''' <summary>
    ''' A zero-length array is not Nothing. Test Foto IsNot Nothing AndAlso Foto.Length &gt; 0
    ''' before treating it as an image.
    ''' </summary>
    Public Property Foto() As Byte()
        Get
            Return _Foto
        End Get
        Set(ByVal Value As Byte())
            _Foto = Value
        End Set
    End Property

    Private _DataConcProf As Date
    ''' <summary>
    ''' DataConcProf defaults to 01/01/0001, like every other Date here.
    ''' </summary>
    Public Property DataConcProf() As Date
        Get
            Return _DataConcProf
        End Get
        Set(ByVal Value As Date)
            _DataConcProf = Value
        End Set
    End Property

    Private _DR As String
    ''' <summary>
    ''' DR, DataDR and ClassifDR are set separately. A classification with no date, or a date with
    ''' no DR text, is accepted.
    ''' </summary>
    Public Property DR() As String
        Get
            Return _DR
        End Get
        Set(ByVal Value As String)
            _DR = Value
        End Set
    End Property

    Private _DataDR As Date
    Public Property DataDR() As Date
        Get
            Return _DataDR
        End Get
        Set(ByVal Value As Date)
            _DataDR = Value
        End Set
    End Property

    Private _ClassifDR As String
    Public Property ClassifDR() As String
        Get
            Return _ClassifDR
        End Get
        Set(ByVal Value As String)
            _ClassifDR = Value
        End Set
    End Property

    Private _ProcessoTransferido As String
    ''' <summary>
    ''' ProcessoTransferido is a String, not a Boolean, so its possible values are whatever callers
    ''' write.
    ''' </summary>
    Public Property ProcessoTransferido() As String
        Get
            Return _ProcessoTransferido
        End Get
        Set(ByVal Value As String)
            _ProcessoTransferido = Value
        End Set
    End Property

    Private _ExoneracaoDR As String
    ''' <summary>
    ''' ExoneracaoDR is text and Exoneracao is a Date. The text is never parsed into the date, so
    ''' the two can disagree.
    ''' </summary>
    Public Property ExoneracaoDR() As String
        Get
            Return _ExoneracaoDR
        End Get
        Set(ByVal Value As String)
            _ExoneracaoDR = Value
        End Set
    End Property

    Private _Exoneracao As Date
    Public Property Exoneracao() As Date
        Get
            Return _Exoneracao
        End Get
        Set(ByVal Value As Date)
            _Exoneracao = Value
        End Set
    End Property

    Private _AposentacaoDR As String
    ''' <summary>
    ''' AposentacaoDR and AposentacaoData follow the same pattern. The String and the Date are
    ''' stored independently.
    ''' </summary>
    Public Property AposentacaoDR() As String
        Get
            Return _AposentacaoDR
        End Get
        Set(ByVal Value As String)
            _AposentacaoDR = Value
        End Set
    End Property

    Private _AposentacaoData As Date
    Public Property AposentacaoData() As Date
        Get
            Return _AposentacaoData
        End Get
        Set(ByVal Value As Date)
            _AposentacaoData = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given and not derived from DATA_NAS here, so the two can disagree.
    ''' </summary>
    Private _LimiteIdade As Date
    Public Property LimiteIdade() As Date
        Get
            Return _LimiteIdade
        End Get
        Set(ByVal Value As Date)
            _LimiteIdade = Value
        End Set
    End Property

    Private _Falecimento As Date
    ''' <summary>
    ''' A Falecimento earlier than DATA_NAS is accepted. An age worked out from an unset Falecimento
    ''' (01/01/0001) comes out negative, so check for Date.MinValue first.
    ''' </summary>
    Public Property Falecimento() As Date
        Get
            Return _Falecimento
        End Get
        Set(ByVal Value As Date)
            _Falecimento = Value
        End Set
    End Property

#End Region


End Class
End Namespace
