' Carries one discipline row for individual support: the discipline id and name, a group string
' and a course id, all filled by the constructor. ModalidadeEnsino is the only member the
' constructor leaves out, so callers assign it afterwards.
Imports SubSonic
Imports SubSonic.Utilities

Namespace DALDTOs
Public Class DTODisciplinaAnoApoioIndividual
    Private _idDisciplina As Integer
    Private _disciplina As String
    Private _grupo As String
    Private _idCurso As Integer

    Public Property idDisciplina As Integer
        Get
            Return _idDisciplina
        End Get
        Set(value As Integer)
            _idDisciplina = value
        End Set
    End Property

    Public Property disciplina As String
        Get
            Return _disciplina
        End Get
        Set(value As String)
            _disciplina = value
        End Set
    End Property

    Public Property grupo As String
        Get
            Return _grupo
        End Get
        Set(value As String)
            _grupo = value
        End Set
    End Property


    Public Property idCurso As Integer
        Get
            Return _idCurso
        End Get
        Set(value As Integer)
            _idCurso = value
        End Set
    End Property

    Public Sub New(idDisciplina As Integer, disciplina As String, grupo As String, idCurso As Integer)
        _idDisciplina = idDisciplina
        _disciplina = disciplina
        _grupo = grupo

        _idCurso = idCurso
    End Sub

    ''' <summary>
    ''' Not set by the constructor, so it holds the default value of ModalidadeDeEnsino until a
    ''' caller assigns it.
    ''' </summary>
    Public Property ModalidadeEnsino As ModalidadeDeEnsino

End Class
End Namespace
