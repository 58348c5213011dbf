' Carries one student row for a repeat-year migration: process number, name, year key with its
' text, and the enrolment key. The constructor copies them into private fields, and plain
' properties expose them for reading and overwriting.
Namespace DALDTOs
    Public Class DTODadosAlunoMigracaoRepetentes

        Private _Processo As Integer
        Private _Aluno As String
        Private _FK_Ano As Integer
        Private _Ano As String
        Private _PK_Matricula As Integer

        Public Property Processo As Integer
            Get
                Return _Processo
            End Get
            Set(value As Integer)
                _Processo = value
            End Set
        End Property
        Public Property Aluno As String
            Get
                Return _Aluno
            End Get
            Set(value As String)
                _Aluno = value
            End Set
        End Property
        Public Property FK_Ano As Integer
            Get
                Return _FK_Ano
            End Get
            Set(value As Integer)
                _FK_Ano = value
            End Set
        End Property
        Public Property Ano As String
            Get
                Return _Ano
            End Get
            Set(value As String)
                _Ano = value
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

        ''' <summary>
        ''' fkAno and ano are passed separately and never checked against each other, so the key and
        ''' the text can describe different years if a caller mixes them.
        ''' </summary>
        Public Sub New(processo As Integer, aluno As String, fkAno As Integer, ano As String, pkMatricula As Integer)
            _Processo = processo
            _Aluno = aluno
            _FK_Ano = fkAno
            _Ano = ano
            _PK_Matricula = pkMatricula
        End Sub
    End Class
End Namespace
