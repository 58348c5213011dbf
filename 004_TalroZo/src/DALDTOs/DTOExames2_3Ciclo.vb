' Holds one exam row for a student in a discipline: row key, school, school year, teaching-level
' key, discipline key and name, an external-student flag, student key, process number, student
' name and the exam grade value. The positional constructor fills all eleven backing fields, and
' each property reads or replaces exactly one of them. No member validates, looks up or derives
' anything.
Namespace DALDTOs
Public Class DTOExames2_3Ciclo

        ''' <summary>
        ''' The first five parameters are all Integer, and FKAluno and NumeroProcesso are two more
        ''' adjacent Integers. Passing any of these in the wrong order therefore compiles silently
        ''' and only shows up in the data.
        ''' </summary>
        Public Sub New(PKRegistoExames2_3Ciclo As Integer, FKEscola As Integer, AnoLectivo As Integer, FKNivelEnsino As Integer, FKDisciplina As Integer, NomeDisciplina As String, AlunoExterno As Boolean, FKAluno As Integer, NumeroProcesso As Integer, NomeAluno As String, FKNotaExame As Double)
            _PK_RegistoExames2_3Ciclo = PKRegistoExames2_3Ciclo
            _FK_Escola = FKEscola
            _Ano_Lectivo = AnoLectivo
            _FK_NivelEnsino = FKNivelEnsino
            _FK_Disciplina = FKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _Aluno_Externo = AlunoExterno
            _FK_Aluno = FKAluno
            _Numero_Processo = NumeroProcesso
            _Nome_Aluno = NomeAluno
            _FK_NotaExame = FKNotaExame
        End Sub

        Private _PK_RegistoExames2_3Ciclo As Integer
        Private _FK_Escola As Integer
        Private _Ano_Lectivo As Integer
        Private _FK_NivelEnsino As Integer
        ''' <summary>
        ''' The discipline and the student are each kept as a key plus a name, and nothing here
        ''' checks that a name matches its key.
        ''' </summary>
        Private _FK_Disciplina As Integer
        Private _Nome_Disciplina as string
        Private _Aluno_Externo As boolean
        Private _FK_Aluno As Integer
        Private _Numero_Processo As Integer
        Private _Nome_Aluno As string
        ''' <summary>
        ''' FK_NotaExame is held as a Double and stored unchanged.
        ''' DTOExames2_3CicloDisciplinasNovoLayout keeps its Fk_NotaExame as an Integer instead.
        ''' </summary>
        Private _FK_NotaExame As Double


        Public Property PK_RegistoExames2_3Ciclo() As Integer
            Get
                Return _PK_RegistoExames2_3Ciclo
            End Get
            Set(value As Integer)
                _PK_RegistoExames2_3Ciclo = value
            End Set
        End Property
        Public Property FK_Escola() As Integer
            Get
                Return _FK_Escola
            End Get
            Set(value As Integer)
                _FK_Escola = value
            End Set
        End Property

        Public Property Ano_Lectivo() As Integer
            Get
                Return _Ano_Lectivo
            End Get
            Set(value As Integer)
                _Ano_Lectivo = value
            End Set
        End Property

        Public Property FK_NivelEnsino() As Integer
            Get
                Return _FK_NivelEnsino
            End Get
            Set(value As Integer)
                _FK_NivelEnsino = value
            End Set
        End Property

        Public Property FK_Disciplina() As Integer
            Get
                Return _FK_Disciplina
            End Get
            Set(value As Integer)
                _FK_Disciplina = value
            End Set
        End Property

        Public Property Nome_Disciplina() As String
            Get
                Return _Nome_Disciplina
            End Get
            Set(value As String)
                _Nome_Disciplina = value
            End Set
        End Property

        ''' <summary>
        ''' The flag is kept as given, and no other field here depends on it.
        ''' </summary>
        Public Property Aluno_Externo() As boolean
            Get
                Return _Aluno_Externo
            End Get
            Set(value As boolean)
                _Aluno_Externo = value
            End Set
        End Property

        Public Property FK_Aluno() As Integer
            Get
                Return _FK_Aluno
            End Get
            Set(value As Integer)
                _FK_Aluno = value
            End Set
        End Property
        Public Property Numero_Processo() As Integer
            Get
                Return _Numero_Processo
            End Get
            Set(value As Integer)
                _Numero_Processo = value
            End Set
        End Property

        Public Property Nome_Aluno() As String
            Get
                Return _Nome_Aluno
            End Get
            Set(value As String)
                _Nome_Aluno = value
            End Set
        End Property

        Public Property FK_NotaExame() As Double
            Get
                Return _FK_NotaExame
            End Get
            Set(value As Double)
                _FK_NotaExame = value
            End Set
        End Property
    End Class
End NameSpace
