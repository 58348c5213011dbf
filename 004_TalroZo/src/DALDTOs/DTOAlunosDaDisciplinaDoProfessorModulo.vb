Namespace DALDTOs
    ''' <summary>
    ''' One student row in a teacher's module list. There is no parameterless constructor, and it
    ''' writes the backing fields directly, so logic later added to a setter would not run at
    ''' construction.
    ''' </summary>
    Public Class DTOAlunosDaDisciplinaDoProfessorModulo


        ''' <summary>
        ''' Each property is a plain read/write pass-through to its backing field with no checks, so
        ''' a caller can change any value after construction and the object holds whatever was last
        ''' assigned.
        ''' </summary>
        Public Property NumOrdem As Integer
            Get
                Return _NumOrdem
            End Get
            Set(ByVal value As Integer)
                _NumOrdem = value
            End Set
        End Property

        Public Property FK_Aluno As Integer
            Get
                Return _FK_Aluno
            End Get
            Set(ByVal value As Integer)
                _FK_Aluno = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing or an empty string is stored and returned unchanged, so any code that displays
        ''' or sorts by name must handle both.
        ''' </summary>
        Public Property NomeAluno As String
            Get
                Return _NomeAluno
            End Get
            Set(ByVal value As String)
                _NomeAluno = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as the whole number given, not worked out from any date, so it only changes when
        ''' a caller sets it.
        ''' </summary>
        Public Property Idade As Integer
            Get
                Return _Idade
            End Get
            Set(ByVal value As Integer)
                _Idade = value
            End Set
        End Property

        ''' <summary>
        ''' Any text is accepted; no fixed set of allowed values is checked here.
        ''' </summary>
        Public Property Situacao As String
            Get
                Return _Situacao
            End Get
            Set(ByVal value As String)
                _Situacao = value
            End Set
        End Property

        Public Property Processo As Integer
            Get
                Return _Processo
            End Get
            Set(ByVal value As Integer)
                _Processo = value
            End Set
        End Property

        ''' <summary>
        ''' Filled from the PKMatricula constructor argument, while IDLinhaMatricula is filled from
        ''' PKLinhaMatricula, so the two can differ for the same row.
        ''' </summary>
        Public Property IDMatricula As Integer
            Get
                Return _IDMatricula
            End Get
            Set(ByVal value As Integer)
                _IDMatricula = value
            End Set
        End Property

        Public Property IDLinhaMatricula As Integer
            Get
                Return _IDLinhaMatricula
            End Get
            Set(ByVal value As Integer)
                _IDLinhaMatricula = value
            End Set
        End Property

        Public Property FK_Turma As Integer
            Get
                Return _FK_Turma
            End Get
            Set(ByVal value As Integer)
                _FK_Turma = value
            End Set
        End Property

        ''' <summary>
        ''' These fields are declared below the properties that use them, which Visual Basic allows;
        ''' the constructor and the setters are the only code shown that writes them.
        ''' </summary>
        Private _NumOrdem As Integer
        Private _FK_Aluno As Integer
        Private _NomeAluno As String
        Private _Idade As Integer
        Private _Situacao As String
        Private _Processo As Integer
        Private _IDMatricula As Integer
        Private _IDLinhaMatricula As Integer
        Private _FK_Turma As Integer
        Private _FK_Ano As Integer
        ''' <summary>
        ''' A Double, so a fractional value such as 12.5 is kept exactly as given rather than
        ''' rounded.
        ''' </summary>
        Private _PercentagemFaltas As Double

        Public Property FK_Ano As Integer
            Get
                Return _FK_Ano
            End Get
            Set(ByVal value As Integer)
                _FK_Ano = value
            End Set
        End Property


        ''' <summary>
        ''' No range is enforced, so the value is stored exactly as the caller gives it.
        ''' </summary>
        Public Property PercentagemFaltas As Double
            Get
                Return _PercentagemFaltas
            End Get
            Set(ByVal value As Double)
                ' A negative value or one above 100 is stored as given.
                _PercentagemFaltas = value
            End Set
        End Property

        ''' <summary>
        ''' Eleven positional arguments, mostly adjacent Integers. A swap such as PKMatricula with
        ''' PKLinhaMatricula compiles silently. The value passed as pkAno is exposed as FK_Ano.
        ''' </summary>
        Public Sub New(ByVal NumeroOrdemTurma As Integer, ByVal FKAluno As Integer, ByVal NomeDoAluno As String, ByVal IdadeAluno As Integer, ByVal SituacaoMatricula As String,
                       ByVal NumeroProcesso As Integer, ByVal PKMatricula As Integer, ByVal PKLinhaMatricula As Integer, ByVal FKTurma As Integer, pkAno As Integer, percentagemFaltas As Double)
            ' Every field gets its argument here and the assignments do not depend on each other,
            ' so their order can change freely; no field is left at its default after
            ' construction.
            _NumOrdem = NumeroOrdemTurma
            _FK_Aluno = FKAluno
            _NomeAluno = NomeDoAluno
            _Idade = IdadeAluno
            _Situacao = SituacaoMatricula
            _Processo = NumeroProcesso
            _IDMatricula = PKMatricula
            _IDLinhaMatricula = PKLinhaMatricula
            _FK_Turma = FKTurma
            _FK_Ano = pkAno
            ' The constructor does no rounding or scaling, so the value read back from
            ' PercentagemFaltas equals the percentagemFaltas argument.
            _PercentagemFaltas = percentagemFaltas
        End Sub

    End Class
End Namespace
