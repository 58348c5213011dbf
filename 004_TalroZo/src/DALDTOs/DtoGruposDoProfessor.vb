' Pairs a teacher's group string with a discipline id and name, all supplied by the constructor
' and exposed as read-write properties.
Namespace DALDTOs
Public Class DTOGruposDoProfessor


    Private _grupo As String
    Private _idDisciplina As Integer
    Private _nomeDisciplina As String

    Public Property Grupo As String
        Get
            Return _grupo
        End Get
        Set(value As String)
            _grupo = value
        End Set
    End Property

    Public Property IdDisciplina As Integer
        Get
            Return _idDisciplina
        End Get
        Set(value As Integer)
            _idDisciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the discipline name held in _nomeDisciplina; the numeric key is IdDisciplina.
    ''' </summary>
    Public Property Disciplina As String
        Get
            Return _nomeDisciplina
        End Get
        Set(value As String)
            _nomeDisciplina = value
        End Set
    End Property


    Public Sub New(grupo As String, idDisciplina As Integer, disciplina As String)
        _grupo = grupo
        _idDisciplina = idDisciplina
        _nomeDisciplina = disciplina
    End Sub


End Class
End Namespace
