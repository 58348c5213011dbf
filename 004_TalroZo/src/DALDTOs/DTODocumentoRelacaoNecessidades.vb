' Carries one document attached to a record keyed by FK_RelacaoNecessidade: its own key, file
' name, description and raw file bytes. Nothing is loaded, checked or converted here.
Namespace DALDTOs
Public Class DTODocumentoRelacaoNecessidades
    Private _PK_DocumentoRelacaoNecessidades As Integer
    Public Property PK_DocumentoRelacaoNecessidades() As Integer
        Get
            Return _PK_DocumentoRelacaoNecessidades
        End Get
        Set(value As Integer)
            _PK_DocumentoRelacaoNecessidades = value
        End Set
    End Property

    Private _FK_RelacaoNecessidade As Integer
    Public Property FK_RelacaoNecessidade() As Integer
        Get
            Return _FK_RelacaoNecessidade
        End Get
        Set(value As Integer)
            _FK_RelacaoNecessidade = value
        End Set
    End Property

    Private _Nome_Ficheiro As String
    Public Property Nome_Ficheiro() As String
        Get
            Return _Nome_Ficheiro
        End Get
        Set(value As String)
            _Nome_Ficheiro = value
        End Set
    End Property

    Private _Descricao_Documento As String
    Public Property Descricao_Documento() As String
        Get
            Return _Descricao_Documento
        End Get
        Set(value As String)
            _Descricao_Documento = value
        End Set
    End Property

    ''' <summary>
    ''' The byte array is stored and returned by reference, not copied. A caller that changes the
    ''' array it passed in or got back also changes this object's content.
    ''' </summary>
    Private _Documento As Byte()
    Public Property Documento() As Byte()
        Get
            Return _Documento
        End Get
        Set(value As Byte())
            _Documento = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing or empty array is accepted unchanged. Nothing ties Nome_Ficheiro to the bytes, so
    ''' keeping them consistent rests with whoever builds the object.
    ''' </summary>
    Public Sub New(ByVal ID_DocumentoRelacaoNecessidades As Integer, ByVal FK_RelacaoNecessidade As Integer, ByVal NomeFicheiro As String, ByVal DescricaoDocumento As String, ByVal DocumentoBinario As Byte())
        _PK_DocumentoRelacaoNecessidades = ID_DocumentoRelacaoNecessidades
        _FK_RelacaoNecessidade = FK_RelacaoNecessidade
        _Nome_Ficheiro = NomeFicheiro
        _Descricao_Documento = DescricaoDocumento
        _Documento = DocumentoBinario
    End Sub
End Class
End Namespace
