' Describes a repeating student's move between classes. It holds the record's own key, the old and
' new class keys, the old enrolment key, and the student's key, process number and name. It only
' stores values: the constructor fills them by position and the properties allow later changes.
Namespace DALDTOs
Public Class DTOListaAlunosRepetentes

    ''' <summary>
    ''' Five of the seven arguments are Integer keys in a row. A caller that swaps FKTurmaAntiga and
    ''' FKNovaTurma still compiles and records the move in the wrong direction.
    ''' </summary>
    Public Sub New(PKMatriculaAlunosRepetentes As Integer, FKTurmaAntiga As Integer, FKNovaTurma As Integer, FKMatriculaAntiga As Integer,
                   FKAluno As Integer, NumeroProcesso As Integer, NomeAluno As String)
        _PK_MatriculaAlunosRepetentes = PKMatriculaAlunosRepetentes
        _FK_TurmaAntiga = FKTurmaAntiga
        _FK_NovaTurma = FKNovaTurma
        _FK_MatriculaAntiga = FKMatriculaAntiga
        _FK_Aluno = FKAluno
        _Numero_Processo = NumeroProcesso
        _Nome_Aluno = NomeAluno
    End Sub

    Private _PK_MatriculaAlunosRepetentes As Integer
    Public Property PK_MatriculaAlunosRepetentes() As Integer
        Get
            Return _PK_MatriculaAlunosRepetentes
        End Get
        Set(ByVal Value As Integer)
            _PK_MatriculaAlunosRepetentes = Value
        End Set
    End Property

    Private _FK_TurmaAntiga As Integer
    Public Property FK_TurmaAntiga() As Integer
        Get
            Return _FK_TurmaAntiga
        End Get
        Set(ByVal Value As Integer)
            _FK_TurmaAntiga = Value
        End Set
    End Property

    Private _FK_NovaTurma As Integer
    Public Property FK_NovaTurma() As Integer
        Get
            Return _FK_NovaTurma
        End Get
        Set(ByVal Value As Integer)
            _FK_NovaTurma = Value
        End Set
    End Property

    Private _FK_MatriculaAntiga As Integer
    Public Property FK_MatriculaAntiga() As Integer
        Get
            Return _FK_MatriculaAntiga
        End Get
        Set(ByVal Value As Integer)
            _FK_MatriculaAntiga = Value
        End Set
    End Property

    Private _FK_Aluno As Integer
    Public Property FK_Aluno() As Integer
        Get
            Return _FK_Aluno
        End Get
        Set(ByVal Value As Integer)
            _FK_Aluno = Value
        End Set
    End Property

    ''' <summary>
    ''' The process number is an Integer, so it holds digits only and keeps no leading zeros.
    ''' </summary>
    Private _Numero_Processo As Integer
    Public Property Numero_Processo() As Integer
        Get
            Return _Numero_Processo
        End Get
        Set(ByVal Value As Integer)
            _Numero_Processo = Value
        End Set
    End Property

    Private _Nome_Aluno As String
    Public Property Nome_Aluno() As String
        Get
            Return _Nome_Aluno
        End Get
        Set(ByVal Value As String)
            _Nome_Aluno = Value
        End Set
    End Property

End Class
End Namespace
