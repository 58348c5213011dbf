' Holds one document attached to a sinistro: its key, the sinistro key, a file name, a description
' and the file contents as a byte array. The contents travel inside the object, so each instance
' carries the whole file in memory.
Namespace DALDTOsSASE
Public Class DTODocumentoSinistro
    Private _PK_DocumentoSaseSinistro As Integer
    Public Property PK_DocumentoSaseSinistro() As Integer
        Get
            Return _PK_DocumentoSaseSinistro
        End Get
        Set(Value As Integer)
            _PK_DocumentoSaseSinistro = Value
        End Set
    End Property


    Private _FK_Sinistro As Integer
    Public Property FK_Sinistro() As Integer
        Get
            Return _FK_Sinistro
        End Get
        Set(Value As Integer)
            _FK_Sinistro = Value
        End Set
    End Property


    ''' <summary>
    ''' The file name is not read from or checked against the bytes in Documento.
    ''' </summary>
    Private _Nome_Ficheiro As String
    Public Property Nome_Ficheiro() As String
        Get
            Return _Nome_Ficheiro
        End Get
        Set(Value As String)
            _Nome_Ficheiro = Value
        End Set
    End Property

    Private _Descricao_Documento As String
    Public Property Descricao_Documento() As String
        Get
            Return _Descricao_Documento
        End Get
        Set(Value As String)
            _Descricao_Documento = Value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the constructor, getter and setter all keep the caller's own
    ''' array. Later changes to that array show through Documento, and Nothing is accepted.
    ''' </summary>
    Private _Documento As Byte()
    Public Property Documento() As Byte()
        Get
            Return _Documento
        End Get
        Set(Value As Byte())
            _Documento = Value
        End Set
    End Property

    Public Sub New(PKDocumentoSaseSinistro As Integer, FKSinistro As Integer, NomeFicheiro As String, DescricaoDocumento As String, DocumentoBinario As Byte())
        _PK_DocumentoSaseSinistro = PKDocumentoSaseSinistro
        _FK_Sinistro = FKSinistro
        _Nome_Ficheiro = NomeFicheiro
        _Descricao_Documento = DescricaoDocumento
        _Documento = DocumentoBinario
    End Sub
End Class
End Namespace
