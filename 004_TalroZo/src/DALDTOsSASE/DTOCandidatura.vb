' Gathers one candidatura into a single flat object: keys and names of the aluno, escola, ano,
' turma, nivel de ensino and escalao it refers to, a run of Boolean flags, a Double capitacao
' value, free-text observations and a birth date. Most values arrive together through the long
' constructor. NomeAbreviadoTurma, Residencia and IdCodigoPostal are not among its parameters and
' must be set afterwards through their properties. The object only stores values: it computes
' nothing, checks nothing and shares no state with other instances.
Namespace DALDTOsSASE
Public Class DTOCandidatura
    Private _PK_Candidatura As Integer
    Public Property PK_Candidatura() As Integer
        Get
            Return _PK_Candidatura
        End Get
        Set(Value As Integer)
            _PK_Candidatura = Value
        End Set
    End Property

    ''' <summary>
    ''' Keys of related records are plain integers with no lookup behind them, so an unset key reads
    ''' as 0, exactly like a real key of 0.
    ''' </summary>
    Private _FK_Matricula As Integer
    Public Property FK_Matricula() As Integer
        Get
            Return _FK_Matricula
        End Get
        Set(Value As Integer)
            _FK_Matricula = Value
        End Set
    End Property

    Private _FK_Aluno As Integer
    Public Property FK_Aluno() As Integer
        Get
            Return _FK_Aluno
        End Get
        Set(Value As Integer)
            _FK_Aluno = Value
        End Set
    End Property

    ''' <summary>
    ''' Numero_Processo and FK_Aluno are separate integers filled from different parameters, and
    ''' nothing here keeps them consistent with each other.
    ''' </summary>
    Private _Numero_Processo As Integer
    Public Property Numero_Processo() As Integer
        Get
            Return _Numero_Processo
        End Get
        Set(Value As Integer)
            _Numero_Processo = Value
        End Set
    End Property

    ''' <summary>
    ''' Names such as this one are stored next to their keys (FK_Aluno here). Changing one does not
    ''' update the other.
    ''' </summary>
    Private _Nome_Aluno As String
    Public Property Nome_Aluno() As String
        Get
            Return _Nome_Aluno
        End Get
        Set(Value As String)
            _Nome_Aluno = Value
        End Set
    End Property

    Private _FK_Escola As Integer
    Public Property FK_Escola() As Integer
        Get
            Return _FK_Escola
        End Get
        Set(Value As Integer)
            _FK_Escola = Value
        End Set
    End Property

    Private _Nome_Escola As String
    Public Property Nome_Escola() As String
        Get
            Return _Nome_Escola
        End Get
        Set(Value As String)
            _Nome_Escola = Value
        End Set
    End Property

    ''' <summary>
    ''' Two separate ano keys are held, FK_AnoNaCandidatura and FK_AnoDaMatricula. They come from
    ''' different constructor parameters, and nothing keeps them equal, so code that needs an ano
    ''' must choose the right one.
    ''' </summary>
    Private _FK_AnoNaCandidatura As Integer
    Public Property FK_AnoNaCandidatura() As Integer
        Get
            Return _FK_AnoNaCandidatura
        End Get
        Set(Value As Integer)
            _FK_AnoNaCandidatura = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the NomeAno parameter, which sits directly after FKAnoNaCandidatura in the
    ''' constructor, not next to FKAnoDaMatricula.
    ''' </summary>
    Private _Nome_Ano As String
    Public Property Nome_Ano() As String
        Get
            Return _Nome_Ano
        End Get
        Set(Value As String)
            _Nome_Ano = Value
        End Set
    End Property

    Private _FK_Turma As Integer
    Public Property FK_Turma() As Integer
        Get
            Return _FK_Turma
        End Get
        Set(Value As Integer)
            _FK_Turma = Value
        End Set
    End Property

    Private _FK_AnoDaMatricula As Integer
    Public Property FK_AnoDaMatricula() As Integer
        Get
            Return _FK_AnoDaMatricula
        End Get
        Set(Value As Integer)
            _FK_AnoDaMatricula = Value
        End Set
    End Property

    Private _Nome_Turma As String
    Public Property Nome_Turma() As String
        Get
            Return _Nome_Turma
        End Get
        Set(Value As String)
            _Nome_Turma = Value
        End Set
    End Property

    Private _FK_NivelEnsino As Integer
    Public Property FK_NivelEnsino() As Integer
        Get
            Return _FK_NivelEnsino
        End Get
        Set(Value As Integer)
            _FK_NivelEnsino = Value
        End Set
    End Property

    Private _Aluno_Repetente As Boolean
    Public Property Aluno_Repetente As Boolean
        Get
            Return _Aluno_Repetente
        End Get
        Set(value As Boolean)
            _Aluno_Repetente = value
        End Set
    End Property

    ''' <summary>
    ''' FK_Escalao, Nome_Escalao and MudouEscalao_Manual are stored independently. Setting
    ''' FK_Escalao changes neither the name nor the flag, so a caller that reassigns the escalao has
    ''' to update those too.
    ''' </summary>
    Private _FK_Escalao As Integer
    Public Property FK_Escalao As Integer
        Get
            Return _FK_Escalao
        End Get
        Set(value As Integer)
            _FK_Escalao = value
        End Set
    End Property

    Private _Nome_Escalao As String
    Public Property Nome_Escalao As String
        Get
            Return _Nome_Escalao
        End Get
        Set(value As String)
            _Nome_Escalao = value
        End Set
    End Property

    Private _MudouEscalao_Manual As Boolean
    Public Property MudouEscalao_Manual As Boolean
        Get
            Return _MudouEscalao_Manual
        End Get
        Set(value As Boolean)
            _MudouEscalao_Manual = value
        End Set
    End Property

    ''' <summary>
    ''' Any Double is accepted, including zero and negative values. No range check is made.
    ''' </summary>
    Private _Valor_Capitacao As Double
    Public Property Valor_Capitacao As Double
        Get
            Return _Valor_Capitacao
        End Get
        Set(value As Double)
            _Valor_Capitacao = value
        End Set
    End Property

    ''' <summary>
    ''' A stored count, not derived from any list of agregado records, so it can differ from the
    ''' number of DTOCandidaturaAgregado objects a caller holds.
    ''' </summary>
    Private _Elementos_Agregado As Integer
    Public Property Elementos_Agregado As Integer
        Get
            Return _Elementos_Agregado
        End Get
        Set(value As Integer)
            _Elementos_Agregado = value
        End Set
    End Property

    ''' <summary>
    ''' From here to Tem_Irmaos come seven independent Boolean flags. None implies or clears
    ''' another; for example, nothing stops Emprestimo_Livros and Sem_Livros from both being True.
    ''' </summary>
    Private _Ficha_Incompleta As Boolean
    Public Property Ficha_Incompleta As Boolean
        Get
            Return _Ficha_Incompleta
        End Get
        Set(value As Boolean)
            _Ficha_Incompleta = value
        End Set
    End Property

    Private _Aluno_NEE As Boolean
    Public Property Aluno_NEE As Boolean
        Get
            Return _Aluno_NEE
        End Get
        Set(value As Boolean)
            _Aluno_NEE = value
        End Set
    End Property

    Private _Emprestimo_Livros As Boolean
    Public Property Emprestimo_Livros As Boolean
        Get
            Return _Emprestimo_Livros
        End Get
        Set(value As Boolean)
            _Emprestimo_Livros = value
        End Set
    End Property

    Private _Sem_Livros As Boolean
    Public Property Sem_Livros As Boolean
        Get
            Return _Sem_Livros
        End Get
        Set(value As Boolean)
            _Sem_Livros = value
        End Set
    End Property

    Private _Aluno_Institucionalizado As Boolean
    Public Property Aluno_Institucionalizado As Boolean
        Get
            Return _Aluno_Institucionalizado
        End Get
        Set(value As Boolean)
            _Aluno_Institucionalizado = value
        End Set
    End Property

    Private _Aluno_RSI As Boolean
    Public Property Aluno_RSI As Boolean
        Get
            Return _Aluno_RSI
        End Get
        Set(value As Boolean)
            _Aluno_RSI = value
        End Set
    End Property

    Private _Tem_Irmaos As Boolean
    Public Property Tem_Irmaos As Boolean
        Get
            Return _Tem_Irmaos
        End Get
        Set(value As Boolean)
            _Tem_Irmaos = value
        End Set
    End Property

    ''' <summary>
    ''' Free text. Nothing and empty strings are stored as given.
    ''' </summary>
    Private _Observacoes_Candidatura As String
    Public Property Observacoes_Candidatura As String
        Get
            Return _Observacoes_Candidatura
        End Get
        Set(value As String)
            _Observacoes_Candidatura = value
        End Set
    End Property

    ''' <summary>
    ''' A plain integer kept apart from both ano keys above and not derived from either.
    ''' </summary>
    Private _Ano_Lectivo As Integer
    Public Property Ano_Lectivo As Integer
        Get
            Return _Ano_Lectivo
        End Get
        Set(value As Integer)
            _Ano_Lectivo = value
        End Set
    End Property

    ''' <summary>
    ''' The property is spelled NaoAtribuir_Ase, while the field uses ASe and the constructor
    ''' parameter ASE. Visual Basic ignores case, so callers may write the property name in any
    ''' casing.
    ''' </summary>
    Private _NaoAtribuir_ASe As Boolean
    Public Property NaoAtribuir_Ase As Boolean
        Get
            Return _NaoAtribuir_ASe
        End Get
        Set(value As Boolean)
            _NaoAtribuir_ASe = value
        End Set
    End Property

    ''' <summary>
    ''' An integer code held separately from FK_Escalao. Neither is derived from the other.
    ''' </summary>
    Private _Escalao_AbonoFamilia As Integer
    Public Property Escalao_AbonoFamilia As Integer
        Get
            Return _Escalao_AbonoFamilia
        End Get
        Set(value As Integer)
            _Escalao_AbonoFamilia = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String, so leading zeros are kept, and no length or format check is applied.
    ''' </summary>
    Private _NIF_Aluno As String
    Public Property NIF_Aluno() As String
        Get
            Return _NIF_Aluno
        End Get
        Set(value As String)
            _NIF_Aluno = value
        End Set
    End Property

    ''' <summary>
    ''' The three Matricula_Galmelio flags are independent Booleans. Nothing here stops more than one
    ''' from being True, or all from being False.
    ''' </summary>
    Private _Matricula_GalmelioAlunos As Boolean
    Public Property Matricula_GalmelioAlunos() As Boolean
        Get
            Return _Matricula_GalmelioAlunos
        End Get
        Set(value As Boolean)
            _Matricula_GalmelioAlunos = value
        End Set
    End Property

    Private _Matricula_GalmelioProfissional As Boolean
    Public Property Matricula_GalmelioProfissional() As Boolean
        Get
            Return _Matricula_GalmelioProfissional
        End Get
        Set(value As Boolean)
            _Matricula_GalmelioProfissional = value
        End Set
    End Property

    Private _Matricula_GalmelioEFA As Boolean
    Public Property Matricula_GalmelioEFA() As Boolean
        Get
            Return _Matricula_GalmelioEFA
        End Get
        Set(value As Boolean)
            _Matricula_GalmelioEFA = value
        End Set
    End Property

    ''' <summary>
    ''' NomeAbreviadoTurma, Residencia and IdCodigoPostal are not constructor parameters. After New
    ''' they hold Nothing, Nothing and 0 until a caller sets them.
    ''' </summary>
    Private _NomeAbreviadoTurma As String
    Public Property NomeAbreviadoTurma As String
        Get
            Return _NomeAbreviadoTurma
        End Get
        Set(value As String)
            _NomeAbreviadoTurma = value
        End Set
    End Property

    Private _Residencia As String
    Public Property Residencia As String
        Get
            Return _Residencia
        End Get
        Set(value As String)
            _Residencia = value
        End Set
    End Property

    Private _IdCodigoPostal As Integer
    Public Property IdCodigoPostal As Integer
        Get
            Return _IdCodigoPostal
        End Get
        Set(value As Integer)
            _IdCodigoPostal = value
        End Set
    End Property

    ''' <summary>
    ''' Takes 35 positional parameters in roughly property order, ending with DataNascimento. Long
    ''' runs of same-typed parameters occur, such as the seven Booleans from FichaIncompleta to
    ''' TemIrmaos and the three MatriculaGalmelio Booleans. A misplaced argument in such a run still
    ''' compiles and lands in the wrong field; named arguments avoid that when a call is edited.
    ''' </summary>
    Public Sub New(PKCandidatura As Integer, FKMatricula As Integer, FKAluno As Integer, NumeroProcesso As Integer, NomeAluno As String, FKEscola As Integer, NomeEscola As String, FKAnoNaCandidatura As Integer, NomeAno As String, FKTurma As Integer, FKAnoDaMatricula As Integer, NomeTurma As String, FKNivelEnsino As Integer, AlunoRepetente As Boolean, FKEscalao As Integer, NomeEscalao As String, MudouEscalaoManual As Boolean, ValorCapitacao As Double, ElementosAgregado As Integer, FichaIncompleta As Boolean, AlunoNEE As Boolean, EmprestimoLivros As Boolean, SemLivros As Boolean, AlunoInstitucionalizado As Boolean, AlunoRSI As Boolean, TemIrmaos As Boolean, ObservacoesCandidatura As String, AnoLectivo As Integer, NaoAtribuirASE As Boolean, EscalaoAbonoFamilia As Integer, NIFAluno As String, MatriculaGalmelioAlunos As Boolean, MatriculaGalmelioProfissional As Boolean, MatriculaGalmelioEFA As Boolean, DataNascimento As Date)
        _PK_Candidatura = PKCandidatura
        _FK_Matricula = FKMatricula
        _FK_Aluno = FKAluno
        _Numero_Processo = NumeroProcesso
        _Nome_Aluno = NomeAluno
        _FK_Escola = FKEscola
        _Nome_Escola = NomeEscola
        _FK_AnoNaCandidatura = FKAnoNaCandidatura
        _Nome_Ano = NomeAno
        _FK_Turma = FKTurma
        _FK_AnoDaMatricula = FKAnoDaMatricula
        _Nome_Turma = NomeTurma
        _FK_NivelEnsino = FKNivelEnsino
        _Aluno_Repetente = AlunoRepetente
        _FK_Escalao = FKEscalao
        _Nome_Escalao = NomeEscalao
        _MudouEscalao_Manual = MudouEscalaoManual
        _Valor_Capitacao = ValorCapitacao
        _Elementos_Agregado = ElementosAgregado
        _Ficha_Incompleta = FichaIncompleta
        _Aluno_NEE = AlunoNEE
        _Emprestimo_Livros = EmprestimoLivros
        _Sem_Livros = SemLivros
        _Aluno_Institucionalizado = AlunoInstitucionalizado
        _Aluno_RSI = AlunoRSI
        _Tem_Irmaos = TemIrmaos
        _Observacoes_Candidatura = ObservacoesCandidatura
        _Ano_Lectivo = AnoLectivo
        _NaoAtribuir_ASe = NaoAtribuirASE
        _Escalao_AbonoFamilia = EscalaoAbonoFamilia
        _NIF_Aluno = NIFAluno
        _Matricula_GalmelioAlunos = MatriculaGalmelioAlunos
        _Matricula_GalmelioProfissional = MatriculaGalmelioProfissional
        _Matricula_GalmelioEFA = MatriculaGalmelioEFA
        ' DataNascimento is stored in the public auto-property _DataNascimento rather than in a
        ' private field like the others. Outside code reads and writes it under that underscored
        ' name.
        _DataNascimento = DataNascimento
    End Sub

    ''' <summary>
    ''' Declared after the constructor but always set by it. As a Date structure it cannot hold a
    ''' null, so passing Nothing stores the type's default value.
    ''' </summary>
    Public Property _DataNascimento As Date

End Class
End Namespace
