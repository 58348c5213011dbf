' Holds one course entry: its key, a university code, a course code, a name and a degree text. The
' single constructor sets all five together, and the properties can change them afterwards.
' Nothing here checks or formats the codes, so they keep whatever text was passed in.
Namespace DALDTOs
Public Class DTOCursosUniversidade
    Private _PK_CursoSuperior As Integer
    Private _CodUniv As String
    Private _CodCurso As String
    Private _Curso As String
    Private _GrauDiploma As String
    Public Property PK_CursoSuperior() As Integer
        Get
            Return _PK_CursoSuperior
        End Get
        Set(ByVal Value As Integer)
            _PK_CursoSuperior = Value
        End Set
    End Property
    Public Property CodUniv() As String
        Get
            Return _CodUniv
        End Get
        Set(ByVal Value As String)
            _CodUniv = Value
        End Set
    End Property
    Public Property CodCurso() As String
        Get
            Return _CodCurso
        End Get
        Set(ByVal Value As String)
            _CodCurso = Value
        End Set
    End Property
    Public Property Curso() As String
        Get
            Return _Curso
        End Get
        Set(ByVal Value As String)
            _Curso = Value
        End Set
    End Property
    Public Property GrauDiploma() As String
        Get
            Return _GrauDiploma
        End Get
        Set(ByVal Value As String)
            _GrauDiploma = Value
        End Set
    End Property
    ''' <summary>
    ''' Parameter names differ from the members they fill (CodigoUniversidade to CodUniv,
    ''' CodigoCurso to CodCurso, NomeCurso to Curso, GrauCurso to GrauDiploma); the four Strings are
    ''' positional, so their order in a call decides where each one lands.
    ''' </summary>
    Public Sub New(ByVal PKCursoSuperior As Integer, ByVal CodigoUniversidade As String, ByVal CodigoCurso As String, ByVal NomeCurso As String, ByVal GrauCurso As String)
        _PK_CursoSuperior = PKCursoSuperior
        _CodUniv = CodigoUniversidade
        _CodCurso = CodigoCurso
        _Curso = NomeCurso
        _GrauDiploma = GrauCurso
    End Sub
End Class
End Namespace
