' Holds one student row for a migration: name, process number, enrolment key, class key, a
' designation text, year key and class name. The single constructor takes them in that order. Each
' property reads and writes its own private field with no checks, so the object only carries these
' values between the data layer and its callers.
Namespace DALDTOs
    Public Class DTODadosAlunoMigracaoForaCiclos
        Private _Aluno As String
        ''' <summary>
        ''' The process number is an Integer, so any leading zeros a source text had are lost.
        ''' </summary>
        Private _Processo As Integer
        Private _PK_Matricula As Integer
        Private _PK_Turma As Integer
        Private _Designacao As String
        Private _PK_Ano As Integer
        Private _NomeTurma As String

        Public Property Aluno As String
            Get
                Return _Aluno
            End Get
            Set(value As String)
                _Aluno = value
            End Set
        End Property
        Public Property Processo As Integer
            Get
                Return _Processo
            End Get
            Set(value As Integer)
                _Processo = value
            End Set
        End Property
        Public Property PK_Matricula As Integer
            Get
                Return _PK_Matricula
            End Get
            Set(value As Integer)
                _PK_Matricula = value
            End Set
        End Property
        Public Property PK_Turma As Integer
            Get
                Return _PK_Turma
            End Get
            Set(value As Integer)
                _PK_Turma = value
            End Set
        End Property
        Public Property Designacao As String
            Get
                Return _Designacao
            End Get
            Set(value As String)
                _Designacao = value
            End Set
        End Property
        Public Property PK_Ano As Integer
            Get
                Return _PK_Ano
            End Get
            Set(value As Integer)
                _PK_Ano = value
            End Set
        End Property
        Public Property NomeTurma As String
            Get
                Return _NomeTurma
            End Get
            Set(value As String)
                _NomeTurma = value
            End Set
        End Property

        ''' <summary>
        ''' pkTurma comes before designacao and pkAno. Because both keys are Integer, passing the
        ''' year key in the class slot compiles and goes unnoticed.
        ''' </summary>
        Public Sub New(aluno As String, processo As Integer, pkMatricula As Integer, pkTurma As Integer, designacao As String, pkAno As Integer, nometurma As String)
            _Aluno = aluno
            _Processo = processo
            _PK_Matricula = pkMatricula
            _PK_Turma = pkTurma
            _Designacao = designacao
            _PK_Ano = pkAno
            _NomeTurma = nometurma
        End Sub
    End Class
End Namespace
