' Carries one staff member's personal, contractual and hours data as read-write properties, each
' backed by a private field whose setter stores the value unchanged. Several values come as a
' numeric code beside a text description (Vinculo with _DescricaoVinculo, Situacao with
' DescricaoSituacao, TipoIdentificacao with DescrIdentificacao), and nothing here keeps the two
' sides of a pair in step. The Boolean flags start False and the Date members start at
' Date.MinValue, so a fresh instance reads as not marked for export and with no dates filled in.
Namespace DALDTOs
Public Class DTODadosPessoalMISI

    ''' <summary>
    ''' Three separate integer identifiers (PK_Exportacao, NumProc and IdFuncionario) are held with
    ''' no link between them, and each reads 0 until assigned.
    ''' </summary>
    Private _PK_Exportacao As Int32
    Private _NumProc As Int32
    ''' <summary>
    ''' Text members start as Nothing, so code that reads one never assigned must allow for Nothing
    ''' before calling string methods on it.
    ''' </summary>
    Private _Nome As String
    Private _Morada As String
    ''' <summary>
    ''' Date is a value type and cannot hold Nothing, so a birth date never set reads as
    ''' Date.MinValue, and callers must test for that value rather than for Nothing.
    ''' </summary>
    Private _DataNas As Date
    Private _NacionalidadeSigla As String
    Private _Sexo As String
    Private _CF As String
    Private _GR As String
    Private _Docente As String
    Private _CodDist As String
    Private _CodConc As String
    Private _CodFreg As String
    Private _DataConcProf As Date
    Private _Vinculo As Int32
    Private _Telef As String
    Private _Email As String
    ''' <summary>
    ''' Hours are whole numbers, so a fractional load cannot be stored here, and no bound stops
    ''' negative values.
    ''' </summary>
    Private _HorasLectivas As Int32
    Private _HorasNLectivas As Int32
    Private _ESCALAO As String
    ''' <summary>
    ''' InicioVinculo and TermoVinculo are stored independently, and nothing checks that the end
    ''' comes after the start; a TermoVinculo never set reads as Date.MinValue, which compares
    ''' earlier than any real InicioVinculo, so range checks must treat that value as absent.
    ''' </summary>
    Private _InicioVinculo As Date
    Private _TermoVinculo As Date
    Private _TipoIdentificacao As Int32
    Private _DescrIdentificacao As String
    ''' <summary>
    ''' CaixaReligiosa is a String here, while DTOContratoME declares a Double with the same name,
    ''' so copying between the two needs an explicit conversion.
    ''' </summary>
    Private _CaixaReligiosa As String
    Private _CodHabDocencia As Int32
    Private _TipoAcumulacao As Int32
    ''' <summary>
    ''' Identification numbers are kept as text, so leading zeros and any separators survive exactly
    ''' as supplied.
    ''' </summary>
    Private _NumCGA As String
    Private _NumSS As String
    Private _NumCaixaRel As String
    Private _ExportarMEVencimento As Boolean
    Private _SubstituicaoTemporaria As Boolean
    Private _Situacao As Int32
    Private _DescricaoSituacao As String
    ''' <summary>
    ''' An unset DataCessouFuncoes reads as Date.MinValue, and it is not tied to Situacao, so
    ''' changing Situacao leaves this date as it was.
    ''' </summary>
    Private _DataCessouFuncoes As Date
    Private _AfectoCantina As Boolean
    Private _IdFuncionario As Int32
    Private _ExportarFuncionario As Boolean
    ''' <summary>
    ''' From here on, the backing fields start with two underscores and their public properties with
    ''' one, so code that binds by property name must use the underscored forms such as
    ''' _CodGrupoMusica.
    ''' </summary>
    Private __CodGrupoMusica As String
    Private __CodGrupoDanca As String
    ''' <summary>
    ''' Five separate whole-number hour counts with no total field, so any sum across them is left
    ''' to the caller; for example, 4, 6, 0, 0 and 10 give 20 only when added outside this class.
    ''' </summary>
    Private __CLHorasPre As Int32
    Private __CLHoras1C As Int32
    Private __CLHoras2C As Int32
    Private __CLHoras3C As Int32
    Private __CLHorasSec As Int32
    Private __DescricaoVinculo As String

    ''' <summary>
    ''' Each getter and setter reads and writes only its own field, so setting one property never
    ''' changes another.
    ''' </summary>
    Public Property PK_Exportacao() As Int32
        Get
            Return _PK_Exportacao
        End Get
        Set(ByVal value As Int32)
            _PK_Exportacao = value
        End Set
    End Property
    Public Property NumProc() As Int32
        Get
            Return _NumProc
        End Get
        Set(ByVal value As Int32)
            _NumProc = value
        End Set
    End Property
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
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
    Public Property DataNas() As Date
        Get
            Return _DataNas
        End Get
        Set(ByVal value As Date)
            _DataNas = value
        End Set
    End Property
    Public Property NacionalidadeSigla() As String
        Get
            Return _NacionalidadeSigla
        End Get
        Set(ByVal value As String)
            _NacionalidadeSigla = value
        End Set
    End Property
    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal value As String)
            _Sexo = value
        End Set
    End Property
    Public Property CF() As String
        Get
            Return _CF
        End Get
        Set(ByVal value As String)
            _CF = value
        End Set
    End Property
    Public Property GR() As String
        Get
            Return _GR
        End Get
        Set(ByVal value As String)
            _GR = value
        End Set
    End Property
    Public Property Docente() As String
        Get
            Return _Docente
        End Get
        Set(ByVal value As String)
            _Docente = value
        End Set
    End Property
    Public Property CodDist() As String
        Get
            Return _CodDist
        End Get
        Set(ByVal value As String)
            _CodDist = value
        End Set
    End Property
    Public Property CodConc() As String
        Get
            Return _CodConc
        End Get
        Set(ByVal value As String)
            _CodConc = value
        End Set
    End Property
    Public Property CodFreg() As String
        Get
            Return _CodFreg
        End Get
        Set(ByVal value As String)
            _CodFreg = value
        End Set
    End Property
    Public Property DataConcProf() As Date
        Get
            Return _DataConcProf
        End Get
        Set(ByVal value As Date)
            _DataConcProf = value
        End Set
    End Property
    Public Property Vinculo() As Int32
        Get
            Return _Vinculo
        End Get
        Set(ByVal value As Int32)
            _Vinculo = value
        End Set
    End Property
    Public Property Telef() As String
        Get
            Return _Telef
        End Get
        Set(ByVal value As String)
            _Telef = value
        End Set
    End Property
    ''' <summary>
    ''' Telef and Email are stored without any format check, so later readers get whatever text
    ''' arrived.
    ''' </summary>
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property
    Public Property HorasLectivas() As Int32
        Get
            Return _HorasLectivas
        End Get
        Set(ByVal value As Int32)
            _HorasLectivas = value
        End Set
    End Property
    Public Property HorasNLectivas() As Int32
        Get
            Return _HorasNLectivas
        End Get
        Set(ByVal value As Int32)
            _HorasNLectivas = value
        End Set
    End Property
    Public Property ESCALAO() As String
        Get
            Return _ESCALAO
        End Get
        Set(ByVal value As String)
            _ESCALAO = value
        End Set
    End Property
    Public Property InicioVinculo() As Date
        Get
            Return _InicioVinculo
        End Get
        Set(ByVal value As Date)
            _InicioVinculo = value
        End Set
    End Property
    Public Property TermoVinculo() As Date
        Get
            Return _TermoVinculo
        End Get
        Set(ByVal value As Date)
            _TermoVinculo = value
        End Set
    End Property
    Public Property TipoIdentificacao() As Int32
        Get
            Return _TipoIdentificacao
        End Get
        Set(ByVal value As Int32)
            _TipoIdentificacao = value
        End Set
    End Property
    Public Property DescrIdentificacao() As String
        Get
            Return _DescrIdentificacao
        End Get
        Set(ByVal value As String)
            _DescrIdentificacao = value
        End Set
    End Property
    Public Property CaixaReligiosa() As String
        Get
            Return _CaixaReligiosa
        End Get
        Set(ByVal value As String)
            _CaixaReligiosa = value
        End Set
    End Property
    Public Property CodHabDocencia() As Int32
        Get
            Return _CodHabDocencia
        End Get
        Set(ByVal value As Int32)
            _CodHabDocencia = value
        End Set
    End Property
    Public Property TipoAcumulacao() As Int32
        Get
            Return _TipoAcumulacao
        End Get
        Set(ByVal value As Int32)
            _TipoAcumulacao = value
        End Set
    End Property
    Public Property NumCGA() As String
        Get
            Return _NumCGA
        End Get
        Set(ByVal value As String)
            _NumCGA = value
        End Set
    End Property
    Public Property NumSS() As String
        Get
            Return _NumSS
        End Get
        Set(ByVal value As String)
            _NumSS = value
        End Set
    End Property
    Public Property NumCaixaRel() As String
        Get
            Return _NumCaixaRel
        End Get
        Set(ByVal value As String)
            _NumCaixaRel = value
        End Set
    End Property
    Public Property ExportarMEVencimento() As Boolean
        Get
            Return _ExportarMEVencimento
        End Get
        Set(ByVal value As Boolean)
            _ExportarMEVencimento = value
        End Set
    End Property
    Public Property SubstituicaoTemporaria() As Boolean
        Get
            Return _SubstituicaoTemporaria
        End Get
        Set(ByVal value As Boolean)
            _SubstituicaoTemporaria = value
        End Set
    End Property
    Public Property Situacao() As Int32
        Get
            Return _Situacao
        End Get
        Set(ByVal value As Int32)
            _Situacao = value
        End Set
    End Property
    Public Property DescricaoSituacao() As String
        Get
            Return _DescricaoSituacao
        End Get
        Set(ByVal value As String)
            _DescricaoSituacao = value
        End Set
    End Property
    Public Property DataCessouFuncoes() As Date
        Get
            Return _DataCessouFuncoes
        End Get
        Set(ByVal value As Date)
            _DataCessouFuncoes = value
        End Set
    End Property
    Public Property AfectoCantina() As Boolean
        Get
            Return _AfectoCantina
        End Get
        Set(ByVal value As Boolean)
            _AfectoCantina = value
        End Set
    End Property
    Public Property IdFuncionario() As Int32
        Get
            Return _IdFuncionario
        End Get
        Set(ByVal value As Int32)
            _IdFuncionario = value
        End Set
    End Property
    ''' <summary>
    ''' ExportarFuncionario and ExportarMEVencimento are independent flags, and setting one leaves
    ''' the other as it was.
    ''' </summary>
    Public Property ExportarFuncionario() As Boolean
        Get
            Return _ExportarFuncionario
        End Get
        Set(ByVal value As Boolean)
            _ExportarFuncionario = value
        End Set
    End Property
    ''' <summary>
    ''' Inside this class, a bare _CodGrupoMusica refers to the property and __CodGrupoMusica to the
    ''' field; both are String and both are reachable, so a mix-up between them still compiles.
    ''' </summary>
    Public Property _CodGrupoMusica() As String
        Get
            Return __CodGrupoMusica
        End Get
        Set(ByVal value As String)
            __CodGrupoMusica = value
        End Set
    End Property
    Public Property _CodGrupoDanca() As String
        Get
            Return __CodGrupoDanca
        End Get
        Set(ByVal value As String)
            __CodGrupoDanca = value
        End Set
    End Property
    ''' <summary>
    ''' Counts are Int32 with no range check, so negative values pass through unchanged.
    ''' </summary>
    Public Property _CLHorasPre() As Int32
        Get
            Return __CLHorasPre
        End Get
        Set(ByVal value As Int32)
            __CLHorasPre = value
        End Set
    End Property
    Public Property _CLHoras1C() As Int32
        Get
            Return __CLHoras1C
        End Get
        Set(ByVal value As Int32)
            __CLHoras1C = value
        End Set
    End Property
    Public Property _CLHoras2C() As Int32
        Get
            Return __CLHoras2C
        End Get
        Set(ByVal value As Int32)
            __CLHoras2C = value
        End Set
    End Property
    Public Property _CLHoras3C() As Int32
        Get
            Return __CLHoras3C
        End Get
        Set(ByVal value As Int32)
            __CLHoras3C = value
        End Set
    End Property
    Public Property _CLHorasSec() As Int32
        Get
            Return __CLHorasSec
        End Get
        Set(ByVal value As Int32)
            __CLHorasSec = value
        End Set
    End Property
    Public Property _DescricaoVinculo() As String
        Get
            Return __DescricaoVinculo
        End Get
        Set(ByVal value As String)
            __DescricaoVinculo = value
        End Set
    End Property


End Class
End Namespace
