' Holds one row relating a student to a class in a school year, with the student's name and key,
' the class name and key, and an enrolment key. Each property wraps a private field with no
' checks, and the constructor sets all six fields at once.
Namespace DALDTOs
Public Class DTORelacaoAlunosEmpresa

    ''' <summary>
    ''' School year kept as text, not a number, so its format is whatever the caller supplies.
    ''' </summary>
    Private _AnoLectivo As String
    Public Property AnoLectivo() As String
        Get
            Return _AnoLectivo
        End Get
        Set(ByVal value As String)
            _AnoLectivo = value
        End Set
    End Property


    Private _Aluno As String
    Public Property Aluno() As String
        Get
            Return _Aluno
        End Get
        Set(ByVal value As String)
            _Aluno = value
        End Set
    End Property


    Private _PK_Aluno As Integer
    Public Property PK_Aluno() As Integer
        Get
            Return _PK_Aluno
        End Get
        Set(ByVal value As Integer)
            _PK_Aluno = value
        End Set
    End Property


    Private _Nome_Turma As String
    Public Property Nome_Turma() As String
        Get
            Return _Nome_Turma
        End Get
        Set(ByVal value As String)
            _Nome_Turma = value
        End Set
    End Property


    Private _FK_Turma As Integer
    Public Property FK_Turma() As Integer
        Get
            Return _FK_Turma
        End Get
        Set(ByVal value As Integer)
            _FK_Turma = value
        End Set
    End Property


    Private _PK_MatriculaAlunoECT As Integer
    Public Property PK_MatriculaAlunoECT() As Integer
        Get
            Return _PK_MatriculaAlunoECT
        End Get
        Set(ByVal value As Integer)
            _PK_MatriculaAlunoECT = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order differs from property order: the enrolment key comes fourth, before the
    ''' class name and key, so positional callers must follow this list.
    ''' </summary>
    Public Sub New(AnoLect As String, NomeAluno As String, PKALuno As Integer, PKMatriculaAlunoECT As Integer, NomeTurma As String, FKTurma As Integer)
        _AnoLectivo = AnoLect
        _Aluno = NomeAluno
        _PK_Aluno = PKALuno
        _PK_MatriculaAlunoECT = PKMatriculaAlunoECT
        _Nome_Turma = NomeTurma
        _FK_Turma = FKTurma
    End Sub

End Class
End Namespace
