' Groups difficulties under a category for display. dtoCategoriasDificuldades holds a category key
' and description, a discipline name and a list of dtoDificuldades.
' DtoCategoriasDificuldadesMatriz does the same for DtoDificuldadesCursos tied to a matrix id.
' Each constructor stores the caller's list reference directly, so items later appended through
' adiciona also appear in the caller's list.
Namespace DALDTOs
Public Class dtoCategoriasDificuldades
    ''' <summary>
    ''' Backing store for both adiciona and the lista property. It stays Nothing after the
    ''' parameterless constructor, or when Nothing is passed, until adiciona or the setter supplies
    ''' a list.
    ''' </summary>
    Private _lista As List(Of dtoDificuldades)

    ''' <summary>
    ''' Appends to lista. After New() it is Nothing until set, so the first call creates an
    ''' empty list before adding.
    ''' </summary>
    Public Sub adiciona(dto As dtoDificuldades)
        If _lista Is Nothing Then _lista = New List(Of dtoDificuldades)()
        ' Uses the lista property, whose getter simply returns _lista, so this adds to the list
        ' that the line above just ensured exists.
        lista.Add(dto)
    End Sub

    Public Property nomeDaDisciplina As String
        Get
            Return _nomeDaDisciplina
        End Get
        Set(value As String)
            _nomeDaDisciplina = value
        End Set
    End Property

    Public Property lista As List(Of dtoDificuldades)
        Get
            Return _lista
        End Get
        Set(value As List(Of dtoDificuldades))
            _lista = value
        End Set
    End Property

    Private _pk_CategoriaDisficuldade As Integer

    Public Property pk_CategoriaDisficuldade() As Integer
        Get
            Return _pk_CategoriaDisficuldade
        End Get
        Set(value As Integer)
            _pk_CategoriaDisficuldade = value
        End Set
    End Property

    Private _descricaoDificuldade As String
    Private _nomeDaDisciplina As String

    Public Property descricaoDificuldade() As String
        Get
            Return _descricaoDificuldade
        End Get
        Set(value As String)
            _descricaoDificuldade = value
        End Set
    End Property

    ''' <summary>
    ''' The discipline name is not a parameter here. Set nomeDaDisciplina through its property after
    ''' construction, or it remains Nothing.
    ''' </summary>
    Public Sub New(pk_CategoriaDisficuldade As Integer, descricaoDificuldade As String, lista As List(Of dtoDificuldades))
        _pk_CategoriaDisficuldade = pk_CategoriaDisficuldade
        _descricaoDificuldade = descricaoDificuldade
        _lista = lista
    End Sub

    ''' <summary>
    ''' Leaves every field at its default: the key is 0, and the description, discipline name and
    ''' list are all Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>
''' This class has no adiciona method, so lista holds only what the constructor or setter supplies
''' and may be Nothing.
''' </summary>
Public Class DtoCategoriasDificuldadesMatriz
    Private _lista As List(Of DtoDificuldadesCursos)
    Private _idCategoriaDisficuldade As Integer
    Private _descricaoCategoriaDificuldade As String
    Private _nomeDaDisciplina As String
    ''' <summary>
    ''' Filled only by the constructor and exposed by no property, so the matrix id cannot be read
    ''' from outside this class.
    ''' </summary>
    Private _idMatriz As Integer

    Public Property idCategoriaDisficuldade As Integer
        Get
            Return _idCategoriaDisficuldade
        End Get
        Set(value As Integer)
            _idCategoriaDisficuldade = value
        End Set
    End Property


    Public Property descricaoCategoriaDificuldade As String
        Get
            Return _descricaoCategoriaDificuldade
        End Get
        Set(value As String)
            _descricaoCategoriaDificuldade = value
        End Set
    End Property

    Public Property nomeDaDisciplina As String
        Get
            Return _nomeDaDisciplina
        End Get
        Set(value As String)
            _nomeDaDisciplina = value
        End Set
    End Property

    Public Property lista As List(Of DtoDificuldadesCursos)
        Get
            Return _lista
        End Get
        Set(value As List(Of DtoDificuldadesCursos))
            _lista = value
        End Set
    End Property

    Public Sub New(idCategoriaDisficuldade As Integer, descricaoCategoriaDificuldade As String, idMatriz As Integer, nomeDisciplina As String, lista As List(Of DtoDificuldadesCursos))
        _idCategoriaDisficuldade = idCategoriaDisficuldade
        _descricaoCategoriaDificuldade = descricaoCategoriaDificuldade
        _idMatriz = idMatriz
        _nomeDaDisciplina = nomeDisciplina
        _lista = lista
    End Sub
End Class
End Namespace
