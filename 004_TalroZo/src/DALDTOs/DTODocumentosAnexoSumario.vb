' Represents a document attached to a summary: its own key, the key of the summary it belongs to,
' the file name, a description and optionally the file's bytes. The four-argument constructor
' passes Nothing for the bytes to the five-argument one, so an instance can exist without file
' contents. Documento stays an auto-property that can be filled later.
Namespace DALDTOs
    Public Class DTODocumentosAnexoSumario
        Private _Pk_DocumentoSumario As Integer
        Private _Fk_Sumario As Integer
        Private _NomeFicheiro As String
        Private _Descricao As String
        ''' <summary>
        ''' Documento is Nothing when the shorter constructor built the object and nothing was
        ''' assigned afterwards.
        ''' </summary>
        Public Property Documento As Byte()
        ''' <summary>
        ''' The property is spelled Pk_Documentosumario, while its field and constructor argument
        ''' use Pk_DocumentoSumario.
        ''' </summary>
        Public Property Pk_Documentosumario As Integer
            Get
                Return _Pk_DocumentoSumario
            End Get
            Set(ByVal value As Integer)
                _Pk_DocumentoSumario = value
            End Set
        End Property

        Public Property Fk_Sumario As Integer
            Get
                Return _Fk_Sumario
            End Get
            Set(ByVal value As Integer)
                _Fk_Sumario = value
            End Set
        End Property

        Public Property NomeFicheiro As String
            Get
                Return _NomeFicheiro
            End Get
            Set(ByVal value As String)
                _NomeFicheiro = value
            End Set
        End Property

        Public Property Descricao As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property

        Public Sub New(ByVal Pk_DocumentoSumario As Integer, Fk_Sumario As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String)
            Me.New(Pk_DocumentoSumario, Fk_Sumario, NomeFicheiro, Descricao, Nothing)
        End Sub
        Public Sub New(ByVal Pk_DocumentoSumario As Integer, Fk_Sumario As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, documento As Byte())
            _Pk_DocumentoSumario = Pk_DocumentoSumario
            _Fk_Sumario = Fk_Sumario
            _NomeFicheiro = NomeFicheiro
            _Descricao = Descricao
            Me.Documento = documento
        End Sub


    End Class
End Namespace
