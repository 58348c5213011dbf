' Holds a teacher's summary of an enrolment for a class, subject and period, in two shapes built
' by two constructors. The twelve-argument constructor fills the keys, the period and the
' curriculum, appreciation and notes texts through the private fields, leaving the per-term
' difficulty and strategy properties Nothing. The seven-argument constructor fills only the
' summary key and those six per-term texts, leaving the other keys and the period at 0 and the
' other texts Nothing. Which properties carry data therefore depends on which constructor made the
' instance.
Namespace DALDTOs
Partial Public Class DTOSinteses

    ''' <summary>
    ''' Backing fields for the first constructor's data; the setters do no checks.
    ''' </summary>
    Private _PK_ProfessorSintese As Integer
    Public Property PK_ProfessorSintese() As Integer
        Get
            Return _PK_ProfessorSintese
        End Get
        Set(ByVal value As Integer)
            _PK_ProfessorSintese = value
        End Set
    End Property

    Private _FK_Professor As Integer
    Public Property FK_Professor() As Integer
        Get
            Return _FK_Professor
        End Get
        Set(ByVal value As Integer)
            _FK_Professor = value
        End Set
    End Property

    Private _FK_Matricula As Integer
    Public Property FK_Matricula() As Integer
        Get
            Return _FK_Matricula
        End Get
        Set(ByVal value As Integer)
            _FK_Matricula = value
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

    Private _FK_Disciplina As Integer
    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _FK_Disciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Only the twelve-argument constructor sets the period, so instances from the other
    ''' constructor report 0.
    ''' </summary>
    Private _Periodo As Integer
    Public Property Periodo() As Integer
        Get
            Return _Periodo
        End Get
        Set(ByVal value As Integer)
            _Periodo = value
        End Set
    End Property

    Private _CurriculoNaoDisciplinar As String
    Public Property CurriculoNaoDisciplinar() As String
        Get
            Return _CurriculoNaoDisciplinar
        End Get
        Set(ByVal value As String)
            _CurriculoNaoDisciplinar = value
        End Set
    End Property

    Private _CurriculoDisciplinar As String
    Public Property CurriculoDisciplinar() As String
        Get
            Return _CurriculoDisciplinar
        End Get
        Set(ByVal value As String)
            _CurriculoDisciplinar = value
        End Set
    End Property

    Private _EducacaoMoral As String
    Public Property EducacaoMoral() As String
        Get
            Return _EducacaoMoral
        End Get
        Set(ByVal value As String)
            _EducacaoMoral = value
        End Set
    End Property

    Private _CurriculoEnriquecimento As String
    Public Property CurriculoEnriquecimento() As String
        Get
            Return _CurriculoEnriquecimento
        End Get
        Set(ByVal value As String)
            _CurriculoEnriquecimento = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the ApGlobal argument of the twelve-argument constructor.
    ''' </summary>
    Private _Apreciacao As String
    Public Property Apreciacao() As String
        Get
            Return _Apreciacao
        End Get
        Set(ByVal value As String)
            _Apreciacao = value
        End Set
    End Property

    Private _Observacoes As String
    Public Property Observacoes() As String
        Get
            Return _Observacoes
        End Get
        Set(ByVal value As String)
            _Observacoes = value
        End Set
    End Property

    ''' <summary>
    ''' Twelve positional arguments in property declaration order; CurrNDisciplinar, EDMoral,
    ''' EnriqCurriculo and ApGlobal map to CurriculoNaoDisciplinar, EducacaoMoral,
    ''' CurriculoEnriquecimento and Apreciacao.
    ''' </summary>
    Public Sub New(PKProfessorSintese As Integer, FKProfessor As Integer, FKMatricula As Integer, FKTurma As Integer, FKDisciplina As Integer, PeriodoSintese As Integer, CurrNDisciplinar As String, CurrDisciplinar As String, EDMoral As String, EnriqCurriculo As String, ApGlobal As String, Obs As String)
        _PK_ProfessorSintese = PKProfessorSintese
        _FK_Professor = FKProfessor
        _FK_Matricula = FKMatricula
        _FK_Turma = FKTurma
        _FK_Disciplina = FKDisciplina
        _Periodo = PeriodoSintese
        _CurriculoNaoDisciplinar = CurrNDisciplinar
        _CurriculoDisciplinar = CurrDisciplinar
        _EducacaoMoral = EDMoral
        _CurriculoEnriquecimento = EnriqCurriculo
        _Apreciacao = ApGlobal
        _Observacoes = Obs
    End Sub


    ''' <summary>
    ''' Fixed pairs for terms 1, 2 and 3 rather than values keyed by Periodo, so each term is its
    ''' own property and a fourth would need new properties and constructor parameters.
    ''' </summary>
    Public Property Dificuldades1Periodo As String
    Public Property Estrategia1Periodo As String
    Public Property Dificuldades2Periodo As String
    Public Property Estrategia2Periodo As String
    Public Property Dificuldades3Periodo As String
    Public Property Estrategia3Periodo As String

    ''' <summary>The difficulties and strategies of each term, as the vocational summaries keep them.</summary>
    Public Sub New(PKProfessorSintese As Integer, Dificuldade1 As String, Estrategia1 As String, Dificuldade2 As String, Estrategia2 As String, Dificuldade3 As String, Estrategia3 As String)
        ' Goes through the property setter rather than the backing field; since the setter only
        ' stores the value, the result is the same.
        Me.PK_ProfessorSintese = PKProfessorSintese
        Dificuldades1Periodo = Dificuldade1
        Estrategia1Periodo = Estrategia1
        Dificuldades2Periodo = Dificuldade2
        Estrategia2Periodo = Estrategia2
        Dificuldades3Periodo = Dificuldade3
        Estrategia3Periodo = Estrategia3
    End Sub

End Class

End Namespace
