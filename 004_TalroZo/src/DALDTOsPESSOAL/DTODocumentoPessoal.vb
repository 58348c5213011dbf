' Holds one personal document record in memory: an owner key, the document's date, number and
' issuing entity, an optional attached file as raw bytes with its name and description, and the
' document's category plus an RGPD flag. The constructor fills every value, and the properties
' allow later changes; no checks or conversions happen anywhere, so any validation is up to the
' caller.
Imports TalroZo.DALDTOsPESSOAL
Namespace DALDTOsPESSOAL
Public Class DTODocumentoPessoal
    Private _PK_DocumentoPessoal As Integer
    Private _FK_Pessoal As Integer
    ''' <summary>
    ''' The date is kept as text rather than as a Date, so nothing here parses it or checks its
    ''' format.
    ''' </summary>
    Private _Data_Documento As String
    Private _Numero_Doc As String
    Private _Entidade_Doc As String
    ''' <summary>
    ''' The constructor and the setter store the array reference as given rather than a copy, so
    ''' later changes to the caller's array show through this object.
    ''' </summary>
    Private _Documento_Anexo As Byte()
    Private _Nome_Ficheiro As String
    Private _Descricao_Ficheiro As String

    ''' <summary>
    ''' These three auto-properties have no access modifier, so they are Public despite their
    ''' underscore names. The compiler creates their backing fields, and the constructor assigns
    ''' them directly.
    ''' </summary>
    Property _FKTipoCategoriaDocumento As Integer
    Property _NomeTipoCategoriaDocumento As String
    Property _RGPD As Boolean

    Public Property PK_DocumentoPessoal As Integer
        Get
            Return _PK_DocumentoPessoal
        End Get
        Set(ByVal PK_DocumentoPessoal As Integer)
            _PK_DocumentoPessoal = PK_DocumentoPessoal
        End Set
    End Property

    Public Property FK_Pessoal As Integer
        Get
            Return _FK_Pessoal
        End Get
        Set(ByVal FK_Pessoal As Integer)
            _FK_Pessoal = FK_Pessoal
        End Set
    End Property

    Public Property Data_Documento As String
        Get
            Return _Data_Documento
        End Get
        Set(ByVal Data_Documento As String)
            _Data_Documento = Data_Documento
        End Set
    End Property

    Public Property Numero_Doc As String
        Get
            Return _Numero_Doc
        End Get
        Set(ByVal Numero_Doc As String)
            _Numero_Doc = Numero_Doc
        End Set
    End Property

    Public Property Entidade_Doc As String
        Get
            Return _Entidade_Doc
        End Get
        Set(ByVal Entidade_Doc As String)
            _Entidade_Doc = Entidade_Doc
        End Set
    End Property

    Public Property Documento_Anexo As Byte()
        Get
            Return _Documento_Anexo
        End Get
        Set(ByVal Documento_Anexo As Byte())
            _Documento_Anexo = Documento_Anexo
        End Set
    End Property

    Public Property Nome_Ficheiro As String
        Get
            Return _Nome_Ficheiro
        End Get
        Set(ByVal Nome_Ficheiro As String)
            _Nome_Ficheiro = Nome_Ficheiro
        End Set
    End Property

    Public Property Descricao_Ficheiro As String
        Get
            Return _Descricao_Ficheiro
        End Get
        Set(ByVal value As String)
            _Descricao_Ficheiro = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns every argument straight to its field with no null or range checks. The category is
    ''' stored as a plain key and name, not as a DTOTipoCategoriaDocumento instance.
    ''' </summary>
    Public Sub New(ByVal PKDocumentoPessoal As Integer, ByVal FKPessoal As Integer, ByVal DataDocumento As String,
                   ByVal NumeroDoc As String, ByVal EntidadeDoc As String, ByVal DocumentoAnexo() As Byte,
                   ByVal NomeFicheiro As String, ByVal DescricaoFicheiro As String, ByVal FKTipoCategoriaDocumento As Integer,
                   ByVal NomeTipoCategoriaDocumento As String, ByVal RGPD As Boolean)
        Me._PK_DocumentoPessoal = PKDocumentoPessoal
        Me._FK_Pessoal = FKPessoal
        Me._Data_Documento = DataDocumento
        Me._Numero_Doc = NumeroDoc
        Me._Entidade_Doc = EntidadeDoc
        Me._Documento_Anexo = DocumentoAnexo
        Me._Nome_Ficheiro = NomeFicheiro
        Me._Descricao_Ficheiro = DescricaoFicheiro
        Me._FKTipoCategoriaDocumento = FKTipoCategoriaDocumento
        Me._NomeTipoCategoriaDocumento = NomeTipoCategoriaDocumento
        Me._RGPD = RGPD
    End Sub

    ''' <summary>
    ''' Nested record for a document category, holding a key, a name and an active flag. Nothing in
    ''' this file links an instance of it to the outer document.
    ''' </summary>
    Public Class DTOTipoCategoriaDocumento
        Property _PKTipoCategoriaDocumento As Integer
        Property _CategoriaDocumento As String
        Property _Ativo As Boolean

        Public Sub New(ByVal PKTipoCategoriaDocumento As Integer, ByVal CategoriaDocumento As String, ByVal Ativo As Boolean)
            Me._PKTipoCategoriaDocumento = PKTipoCategoriaDocumento
            Me._CategoriaDocumento = CategoriaDocumento
            Me._Ativo = Ativo
        End Sub
    End Class

End Class
End Namespace
