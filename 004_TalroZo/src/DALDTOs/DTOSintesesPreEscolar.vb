' Holds one pre-school summary of an enrolment for a class, subject and period: the summary text,
' lesson counts, justified and unjustified absences, and the assessment type with its description.
' Each property wraps its own private field with no checks, and the constructor writes the fields
' directly, so any value, including negative counts or Nothing text, is stored as given. Lesson
' counts are Double while absence counts are Integer.
Namespace DALDTOs
Public Class DTOSintesesPreEscolar

    ''' <summary>
    ''' Backing field shared by the constructor and the property; the setters add no logic, so
    ''' writing the field directly has the same effect as going through the property.
    ''' </summary>
    Private _PK_ProfessorSintesePre As Integer
    Public Property PK_ProfessorSintesePre() As Integer
        Get
            Return _PK_ProfessorSintesePre
        End Get
        Set(ByVal value As Integer)
            _PK_ProfessorSintesePre = value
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
    ''' Period number as a plain Integer with no range check here.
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

    Private _Sintese As String
    Public Property Sintese() As String
        Get
            Return _Sintese
        End Get
        Set(ByVal value As String)
            _Sintese = value
        End Set
    End Property

    ''' <summary>
    ''' Lesson counts are Double, so fractional values such as 1.5 are kept as given, unlike the
    ''' Integer absence counts.
    ''' </summary>
    Private _AulasPrevistas As Double
    Public Property AulasPrevistas() As Double
        Get
            Return _AulasPrevistas
        End Get
        Set(ByVal value As Double)
            _AulasPrevistas = value
        End Set
    End Property

    Private _AulasDadas As Double
    Public Property AulasDadas() As Double
        Get
            Return _AulasDadas
        End Get
        Set(ByVal value As Double)
            _AulasDadas = value
        End Set
    End Property

    Private _AulasAssistidas As Double
    Public Property AulasAssistidas() As Double
        Get
            Return _AulasAssistidas
        End Get
        Set(ByVal value As Double)
            _AulasAssistidas = value
        End Set
    End Property

    ''' <summary>
    ''' Absences are whole numbers, kept separately for justified and unjustified.
    ''' </summary>
    Private _FaltasJustificadas As Integer
    Public Property FaltasJustificadas() As Integer
        Get
            Return _FaltasJustificadas
        End Get
        Set(ByVal value As Integer)
            _FaltasJustificadas = value
        End Set
    End Property

    Private _FaltasInjustificadas As Integer
    Public Property FaltasInjustificadas() As Integer
        Get
            Return _FaltasInjustificadas
        End Get
        Set(ByVal value As Integer)
            _FaltasInjustificadas = value
        End Set
    End Property

    ''' <summary>
    ''' Key of the assessment type; its text travels alongside in Descricao_Avaliacao.
    ''' </summary>
    Private _FK_TipoAvaliacao As Integer
    Public Property FK_TipoAvaliacao() As Integer
        Get
            Return _FK_TipoAvaliacao
        End Get
        Set(ByVal value As Integer)
            _FK_TipoAvaliacao = value
        End Set
    End Property

    Private _Descricao_Avaliacao As String
    Public Property Descricao_Avaliacao() As String
        Get
            Return _Descricao_Avaliacao
        End Get
        Set(ByVal value As String)
            _Descricao_Avaliacao = value
        End Set
    End Property

    ''' <summary>
    ''' Takes all thirteen values positionally in property declaration order; there is no
    ''' parameterless constructor, so every instance is built through this list.
    ''' </summary>
    Public Sub New(PKProfessorSintesePre As Integer, FKMatricula As Integer, FKTurma As Integer, FKDisciplina As Integer, PeriodoSintese As Integer, SinteseDisciplinar As String, APrevistas As Double, ADadas As Double, AAssistidas As Double, FJustificadas As Integer, FInjustificadas As Integer, FKTipoAvaliacao As Integer, DescricaoAvaliacao As String)
        _PK_ProfessorSintesePre = PKProfessorSintesePre
        _FK_Matricula = FKMatricula
        _FK_Turma = FKTurma
        _FK_Disciplina = FKDisciplina
        _Periodo = PeriodoSintese
        ' SinteseDisciplinar fills Sintese as given; a Nothing argument stays Nothing.
        _Sintese = SinteseDisciplinar
        _AulasPrevistas = APrevistas
        _AulasDadas = ADadas
        _AulasAssistidas = AAssistidas
        _FaltasJustificadas = FJustificadas
        _FaltasInjustificadas = FInjustificadas
        _FK_TipoAvaliacao = FKTipoAvaliacao
        _Descricao_Avaliacao = DescricaoAvaliacao
    End Sub

End Class
End Namespace
