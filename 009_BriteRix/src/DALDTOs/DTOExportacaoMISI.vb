' Records one export run. It holds the school year as both a number and a text, a financial year,
' a send moment, the contact details of the person responsible, whether the send succeeded, the
' path where a file was written, an error report, the send date and a software version string. The
' fourteen-argument constructor copies each value into its field, and the read/write properties
' expose them afterwards. No rule ties any of these values to another.
Namespace DALDTOs
Public Class DTOExportacaoMISI
    Private _PK_Exportacao As Integer
    Public Property PK_Exportacao() As Integer
        Get
            Return _PK_Exportacao
        End Get
        Set(ByVal value As Integer)
            _PK_Exportacao = value
        End Set
    End Property

    ''' <summary>
    ''' The school year appears twice, as AnoLectivo_Inteiro and AnoLectivo_Texto. Nothing keeps the
    ''' two in agreement, so code that changes one must change the other.
    ''' </summary>
    Private _AnoLectivo_Inteiro As Integer
    Public Property AnoLectivo_Inteiro() As Integer
        Get
            Return _AnoLectivo_Inteiro
        End Get
        Set(ByVal value As Integer)
            _AnoLectivo_Inteiro = value
        End Set
    End Property

    Private _AnoLectivo_Texto As String
    Public Property AnoLectivo_Texto() As String
        Get
            Return _AnoLectivo_Texto
        End Get
        Set(ByVal value As String)
            _AnoLectivo_Texto = value
        End Set
    End Property

    Private _Ano_Economico As Integer
    Public Property Ano_Economico() As Integer
        Get
            Return _Ano_Economico
        End Get
        Set(ByVal value As Integer)
            _Ano_Economico = value
        End Set
    End Property

    ''' <summary>
    ''' Momento_Envio is a bare Integer with no range check here; its meaning comes from whichever
    ''' code writes it.
    ''' </summary>
    Private _Momento_Envio As Integer
    Public Property Momento_Envio() As Integer
        Get
            Return _Momento_Envio
        End Get
        Set(ByVal value As Integer)
            _Momento_Envio = value
        End Set
    End Property

    Private _Nome_Responsavel As String
    Public Property Nome_Responsavel() As String
        Get
            Return _Nome_Responsavel
        End Get
        Set(ByVal value As String)
            _Nome_Responsavel = value
        End Set
    End Property

    Private _Email_Responsavel As String
    Public Property Email_Responsavel() As String
        Get
            Return _Email_Responsavel
        End Get
        Set(ByVal value As String)
            _Email_Responsavel = value
        End Set
    End Property

    Private _Telefone_Responsavel As String
    Public Property Telefone_Responsavel() As String
        Get
            Return _Telefone_Responsavel
        End Get
        Set(ByVal value As String)
            _Telefone_Responsavel = value
        End Set
    End Property

    Private _Fax_Responsavel As String
    Public Property Fax_Responsavel() As String
        Get
            Return _Fax_Responsavel
        End Get
        Set(ByVal value As String)
            _Fax_Responsavel = value
        End Set
    End Property

    ''' <summary>
    ''' Envio_Sucesso and Relatorio_Erro are independent fields. A failed send is not required to
    ''' carry an error text, and a successful one is not required to leave it empty.
    ''' </summary>
    Private _Envio_Sucesso As Boolean
    Public Property Envio_Sucesso() As Boolean
        Get
            Return _Envio_Sucesso
        End Get
        Set(ByVal value As Boolean)
            _Envio_Sucesso = value
        End Set
    End Property

    Private _Caminho_GravouFicheiro As String
    Public Property Caminho_GravouFicheiro() As String
        Get
            Return _Caminho_GravouFicheiro
        End Get
        Set(ByVal value As String)
            _Caminho_GravouFicheiro = value
        End Set
    End Property

    Private _Relatorio_Erro As String
    Public Property Relatorio_Erro() As String
        Get
            Return _Relatorio_Erro
        End Get
        Set(ByVal value As String)
            _Relatorio_Erro = value
        End Set
    End Property

    ''' <summary>
    ''' The send date is a String rather than a Date, so its format is whatever the caller supplied.
    ''' </summary>
    Private _Data_Envio As String
    Public Property Data_Envio() As String
        Get
            Return _Data_Envio
        End Get
        Set(ByVal value As String)
            _Data_Envio = value
        End Set
    End Property

    Private _Versao_Software As String
    Public Property Versao_Software() As String
        Get
            Return _Versao_Software
        End Get
        Set(ByVal value As String)
            _Versao_Software = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments are positional. NomeResponsavel, EmailResponsavel, TelefoneResponsavel and
    ''' FaxResponsavel are four adjacent Strings, so passing them out of order compiles and stores,
    ''' say, a phone number as the e-mail without any error.
    ''' </summary>
    Public Sub New(ByVal PKExportacao As Integer, ByVal AnoLectivoInteiro As Integer, ByVal AnoLectivoTexto As String, ByVal AnoEconomico As Integer, ByVal MomentoEnvio As Integer, ByVal NomeResponsavel As String, ByVal EmailResponsavel As String, ByVal TelefoneResponsavel As String, ByVal FaxResponsavel As String, ByVal EnvioSucesso As Boolean, ByVal CaminhoGravouFicheiro As String, ByVal RelatorioErro As String, ByVal DataEnvio As String, ByVal VersaoSoftware As String)
        ' Each field is assigned as passed, with no trimming or null checks, so Nothing given for
        ' a string stays Nothing.
        _PK_Exportacao = PKExportacao
        _AnoLectivo_Inteiro = AnoLectivoInteiro
        _AnoLectivo_Texto = AnoLectivoTexto
        _Ano_Economico = AnoEconomico
        _Momento_Envio = MomentoEnvio
        _Nome_Responsavel = NomeResponsavel
        _Email_Responsavel = EmailResponsavel
        _Telefone_Responsavel = TelefoneResponsavel
        _Fax_Responsavel = FaxResponsavel
        _Envio_Sucesso = EnvioSucesso
        _Caminho_GravouFicheiro = CaminhoGravouFicheiro
        _Relatorio_Erro = RelatorioErro
        _Data_Envio = DataEnvio
        _Versao_Software = VersaoSoftware
    End Sub
End Class
End Namespace
