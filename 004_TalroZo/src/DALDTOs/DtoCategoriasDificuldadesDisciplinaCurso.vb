' Groups the difficulties of one category for a discipline within a course. It holds the category
' id and description, the discipline name and a list of DtoDificuldadesCursos, all given to the
' constructor. The list reference is stored as passed, so the caller and this object share the
' same list.
Namespace DALDTOs
Public Class DtoCategoriasDificuldadesDisciplinaCurso
    Private _lista As List(Of DtoDificuldadesCursos)
    Private _idCategoriaDificuldade As Integer
    Private _descricaoCategoriaDificuldade As String
    Private _nomeDaDisciplina As String
    ''' <summary>
    ''' The discipline and course ids are set only by the constructor and have no properties, so
    ''' they cannot be read from outside the class.
    ''' </summary>
    Private _idDisciplina As Integer
    Private _idCurso As Integer

    Public Property idCategoriaDificuldade As Integer
        Get
            Return _idCategoriaDificuldade
        End Get
        Set(value As Integer)
            _idCategoriaDificuldade = value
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

    ''' <summary>
    ''' The first parameter is spelled idCategoriaDisficuldade but fills _idCategoriaDificuldade.
    ''' The discipline id comes before the course id in the argument list.
    ''' </summary>
    Public Sub New(idCategoriaDisficuldade As Integer, descricaoCategoriaDificuldade As String, idDisciplina As Integer, idCurso As Integer, nomeDisciplina As String, lista As List(Of DtoDificuldadesCursos))
        _idCategoriaDificuldade = idCategoriaDisficuldade
        _descricaoCategoriaDificuldade = descricaoCategoriaDificuldade
        _idCurso = idCurso
        _idDisciplina = idDisciplina
        _nomeDaDisciplina = nomeDisciplina
        _lista = lista
    End Sub
End Class

End Namespace
