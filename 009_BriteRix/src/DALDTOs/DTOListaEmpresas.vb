' Holds one company's listing data: key, company name, NIF, address, a postal-code key with CP4,
' CP3 and locality text, phone, email, legal nature, main activity, CAE, notes, and the
' representative with their role. The constructor takes sixteen positional arguments whose names
' often differ from the properties they fill. Every property can later be read and written without
' checks.
Namespace DALDTOs
Public Class DTOListaEmpresas
    ''' <summary>
    ''' Several arguments are renamed on the way in. NomeEmpresa fills DesignacaoSocial,
    ''' CodigoLocalidade fills Localidade, and Telef and Mail fill Telefone and Email. Natureza
    ''' fills NaturezaJuridica, Actividade fills ActividadePrincipal, OBS fills Observacoes and
    ''' Representante fills RepresentanteEmpresa. Follow this mapping when tracing where a property
    ''' gets its value.
    ''' </summary>
    Public Sub New(PKEmpresa As Integer, NomeEmpresa As String, NIFEmpresa As Integer, MoradaEmpresa As String, FKCodigoPostal As Integer, CodigoCP4 As String, CodigoCP3 As String, CodigoLocalidade As String, Telef As String, Mail As String, Natureza As String, Actividade As String, CAEEmpresa As Integer, OBS As String, Representante As String, CargodoRepresentante As String)
        _PK_Empresa = PKEmpresa
        _DesignacaoSocial = NomeEmpresa
        _NIF = NIFEmpresa
        _Morada = MoradaEmpresa
        _FK_CodigoPostal = FKCodigoPostal
        _CP4 = CodigoCP4
        _CP3 = CodigoCP3
        _Localidade = CodigoLocalidade
        _Telefone = Telef
        _Email = Mail
        _NaturezaJuridica = Natureza
        _ActividadePrincipal = Actividade
        _CAE = CAEEmpresa
        _Observacoes = OBS
        _RepresentanteEmpresa = Representante
        _CargoRepresentante = CargodoRepresentante

    End Sub
    Private _PK_Empresa As Integer
    Public Property PK_Empresa() As Integer
        Get
            Return _PK_Empresa
        End Get
        Set(ByVal Value As Integer)
            _PK_Empresa = Value
        End Set
    End Property
    Private _DesignacaoSocial As String
    Public Property DesignacaoSocial() As String
        Get
            Return _DesignacaoSocial
        End Get
        Set(ByVal Value As String)
            _DesignacaoSocial = Value
        End Set
    End Property

    ''' <summary>
    ''' NIF is an Integer, so it is capped at Integer.MaxValue (2,147,483,647) and holds no leading
    ''' zeros or separators.
    ''' </summary>
    Private _NIF As Integer
    Public Property NIF() As Integer
        Get
            Return _NIF
        End Get
        Set(ByVal Value As Integer)
            _NIF = Value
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

    ''' <summary>
    ''' The postal-code key sits next to the CP4, CP3 and Localidade text, and nothing here checks
    ''' that the text matches the key.
    ''' </summary>
    Private _FK_CodigoPostal As Integer
    Public Property FK_CodigoPostal() As Integer
        Get
            Return _FK_CodigoPostal
        End Get
        Set(ByVal Value As Integer)
            _FK_CodigoPostal = Value
        End Set
    End Property

    ''' <summary>
    ''' CP4 and CP3 are strings, so leading zeros survive, unlike in the Integer NIF and CAE.
    ''' </summary>
    Private _CP4 As String
    Public Property CP4() As String
        Get
            Return _CP4
        End Get
        Set(ByVal Value As String)
            _CP4 = Value
        End Set
    End Property

    Private _CP3 As String
    Public Property CP3() As String
        Get
            Return _CP3
        End Get
        Set(ByVal Value As String)
            _CP3 = Value
        End Set
    End Property

    Private _Localidade As String
    Public Property Localidade() As String
        Get
            Return _Localidade
        End Get
        Set(ByVal Value As String)
            _Localidade = Value
        End Set
    End Property
    Private _Telefone As String
    Public Property Telefone() As String
        Get
            Return _Telefone
        End Get
        Set(ByVal Value As String)
            _Telefone = Value
        End Set
    End Property
    Private _Email As String
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property
    Private _NaturezaJuridica As String
    Public Property NaturezaJuridica() As String
        Get
            Return _NaturezaJuridica
        End Get
        Set(ByVal Value As String)
            _NaturezaJuridica = Value
        End Set
    End Property
    Private _ActividadePrincipal As String
    Public Property ActividadePrincipal() As String
        Get
            Return _ActividadePrincipal
        End Get
        Set(ByVal Value As String)
            _ActividadePrincipal = Value
        End Set
    End Property
    ''' <summary>
    ''' CAE is an Integer, so a code written with a leading zero is stored without it.
    ''' </summary>
    Private _CAE As Integer
    Public Property CAE() As Integer
        Get
            Return _CAE
        End Get
        Set(ByVal Value As Integer)
            _CAE = Value
        End Set
    End Property
    Private _Observacoes As String
    Public Property Observacoes() As String
        Get
            Return _Observacoes
        End Get
        Set(ByVal Value As String)
            _Observacoes = Value
        End Set
    End Property
    ''' <summary>
    ''' The representative's name and role are independent strings, and either can be set without
    ''' the other.
    ''' </summary>
    Private _RepresentanteEmpresa As String
    Public Property RepresentanteEmpresa() As String
        Get
            Return _RepresentanteEmpresa
        End Get
        Set(ByVal Value As String)
            _RepresentanteEmpresa = Value
        End Set
    End Property
    Private _CargoRepresentante As String
    Public Property CargoRepresentante() As String
        Get
            Return _CargoRepresentante
        End Get
        Set(ByVal Value As String)
            _CargoRepresentante = Value
        End Set
    End Property


End Class
End Namespace
