' Holds the settings of one Escola record as a single value object, built in one call by its
' fifteen-argument constructor. Twelve values sit in private fields behind get/set properties.
' Three more, _NomeEscola, _NomeEscolaImpressao and _Email, are public auto-properties declared
' after them. There is no parameterless constructor, so every instance starts with all fifteen
' values supplied, and no member validates or derives anything.
Namespace DALDTOs
Public Class DTODadosEscolaInovarPessoal

    Private _PK_Escola As Integer
    Private _NIF_Escola As String
    ''' <summary>
    ''' _Referencia_CGA is an Integer, while _Referencia_TransfCGA is a String, so moving a value
    ''' between them needs an explicit conversion, and the Integer one cannot keep leading zeros.
    ''' </summary>
    Private _Referencia_CGA As Integer
    Private _Descricao_CGA As String
    Private _NumGuia_CGA As String
    Private _Referencia_TransfCGA As String
    ''' <summary>
    ''' The three SS values and the three FicheiroDGT values are separate Strings with no format
    ''' rule here; each is returned exactly as stored.
    ''' </summary>
    Private _Codigo_SS As String
    Private _Numero_SS As String
    Private _Descricao_SS As String
    Private _FicheiroDGT_Codigo As String
    Private _FicheiroDGT_Balcao As String
    Private _FicheiroDGT_ContaEmissora As String
    Public Property PK_Escola() As Integer
        Get
            Return _PK_Escola
        End Get
        Set(ByVal Value As Integer)
            _PK_Escola = Value
        End Set
    End Property
    Public Property NIF_Escola() As String
        Get
            Return _NIF_Escola
        End Get
        Set(ByVal Value As String)
            _NIF_Escola = Value
        End Set
    End Property
    Public Property Referencia_CGA() As Integer
        Get
            Return _Referencia_CGA
        End Get
        Set(ByVal Value As Integer)
            _Referencia_CGA = Value
        End Set
    End Property
    Public Property Descricao_CGA() As String
        Get
            Return _Descricao_CGA
        End Get
        Set(ByVal Value As String)
            _Descricao_CGA = Value
        End Set
    End Property
    Public Property NumGuia_CGA() As String
        Get
            Return _NumGuia_CGA
        End Get
        Set(ByVal Value As String)
            _NumGuia_CGA = Value
        End Set
    End Property
    Public Property Referencia_TransfCGA() As String
        Get
            Return _Referencia_TransfCGA
        End Get
        Set(ByVal Value As String)
            _Referencia_TransfCGA = Value
        End Set
    End Property
    Public Property Codigo_SS() As String
        Get
            Return _Codigo_SS
        End Get
        Set(ByVal Value As String)
            _Codigo_SS = Value
        End Set
    End Property
    Public Property Numero_SS() As String
        Get
            Return _Numero_SS
        End Get
        Set(ByVal Value As String)
            _Numero_SS = Value
        End Set
    End Property
    Public Property Descricao_SS() As String
        Get
            Return _Descricao_SS
        End Get
        Set(ByVal Value As String)
            _Descricao_SS = Value
        End Set
    End Property
    Public Property FicheiroDGT_Codigo() As String
        Get
            Return _FicheiroDGT_Codigo
        End Get
        Set(ByVal Value As String)
            _FicheiroDGT_Codigo = Value
        End Set
    End Property
    Public Property FicheiroDGT_Balcao() As String
        Get
            Return _FicheiroDGT_Balcao
        End Get
        Set(ByVal Value As String)
            _FicheiroDGT_Balcao = Value
        End Set
    End Property
    Public Property FicheiroDGT_ContaEmissora() As String
        Get
            Return _FicheiroDGT_ContaEmissora
        End Get
        Set(ByVal Value As String)
            _FicheiroDGT_ContaEmissora = Value
        End Set
    End Property
    ''' <summary>
    ''' These three auto-properties come after the wrapped fields and are the last three constructor
    ''' parameters, written through their setters; _NomeEscola and _NomeEscolaImpressao are
    ''' independent, so changing one leaves the other as it was.
    ''' </summary>
    Public Property _NomeEscola As String
    Public Property _NomeEscolaImpressao As String
    Public Property _Email As String

    ''' <summary>
    ''' Copies each of the fifteen arguments into its member in order, with no checks. After
    ''' ReferenciaCGA come twelve String parameters in a row, so a call that swaps two of them, such
    ''' as CodigoSS and NumeroSS, still compiles and stores each value in the other's place.
    ''' </summary>
    Public Sub New(ByVal PKEscola As Integer, ByVal NIFEscola As String, ByVal ReferenciaCGA As Integer, ByVal DescricaoCGA As String, _
                    ByVal NumGuiaCGA As String, ByVal ReferenciaTransfCGA As String, ByVal CodigoSS As String, ByVal NumeroSS As String, _
                    ByVal DescricaoSS As String, ByVal FicheiroDGTCodigo As String, ByVal FicheiroDGTBalcao As String, ByVal FicheiroDGTContaEmissora As String, _
                    ByVal NomeEscola As String, ByVal NomeEscolaImpressao As String, ByVal Email As String)
        _PK_Escola = PKEscola
        _NIF_Escola = NIFEscola
        _Referencia_CGA = ReferenciaCGA
        _Descricao_CGA = DescricaoCGA
        _NumGuia_CGA = NumGuiaCGA
        _Referencia_TransfCGA = ReferenciaTransfCGA
        _Codigo_SS = CodigoSS
        _Numero_SS = NumeroSS
        _Descricao_SS = DescricaoSS
        _FicheiroDGT_Codigo = FicheiroDGTCodigo
        _FicheiroDGT_Balcao = FicheiroDGTBalcao
        _FicheiroDGT_ContaEmissora = FicheiroDGTContaEmissora
        _NomeEscola = NomeEscola
        _NomeEscolaImpressao = NomeEscolaImpressao
        _Email = Email
    End Sub
End Class
End Namespace
