' Holds one subject taught in a shift for a teacher's summaries menu, with each value in a private
' field behind a read-write property. The constructor writes the fields directly, so no property
' code runs during construction. After that, each property only returns or replaces its own field,
' with no checks and no derived values.
Namespace DALDTOs
Public Class DTODisciplinasProfessorMenuSumariosWeb

    Private _PK_Disciplina As Integer
    Private _Nome_Disciplina As String
    Private _FK_OfertaTurno As Integer
    ''' <summary>
    ''' Stored exactly as the caller passes it. It is a separate string and is not built from, or
    ''' kept in step with, the subject and shift keys stored beside it.
    ''' </summary>
    Private _FKDisciplina_FKOfertaTurno As String
    Private _FK_Turma As Integer
    Private _Ordem_Disciplina As Integer


    Public Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal FKOfertaTurno As Integer, ByVal FKDisciplinaFKOfertaTurno As String, ByVal FKTurma As Integer, ByVal OrdemDisciplina As Integer)
        _PK_Disciplina = PKDisciplina
        _Nome_Disciplina = NomeDisciplina
        _FK_OfertaTurno = FKOfertaTurno
        _FKDisciplina_FKOfertaTurno = FKDisciplinaFKOfertaTurno
        _FK_Turma = FKTurma
        _Ordem_Disciplina = OrdemDisciplina
    End Sub
    ''' <summary>
    ''' None of these properties validates its input, so any value, including 0 or Nothing, is
    ''' accepted and returned unchanged.
    ''' </summary>
    Public Property FK_Turma() As Integer
        Get
            Return _FK_Turma
        End Get
        Set(ByVal value As Integer)
            _FK_Turma = value
        End Set
    End Property

    Public Property PK_Disciplina() As Integer
        Get
            Return _PK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _PK_Disciplina = value
        End Set

    End Property
    Public Property Nome_Disciplina() As String
        Get
            Return _Nome_Disciplina
        End Get
        Set(ByVal value As String)
            _Nome_Disciplina = value
        End Set

    End Property

    Public Property FK_OfertaTurno() As Integer
        Get
            Return _FK_OfertaTurno
        End Get
        Set(ByVal value As Integer)
            _FK_OfertaTurno = value
        End Set

    End Property

    Public Property FKDisciplina_FKOfertaTurno() As String
        Get
            Return _FKDisciplina_FKOfertaTurno
        End Get
        Set(ByVal value As String)
            _FKDisciplina_FKOfertaTurno = value
        End Set

    End Property

    Public Property Ordem_Disciplina() As Integer
        Get
            Return _Ordem_Disciplina
        End Get
        Set(ByVal value As Integer)
            _Ordem_Disciplina = value
        End Set
    End Property

End Class
End Namespace
