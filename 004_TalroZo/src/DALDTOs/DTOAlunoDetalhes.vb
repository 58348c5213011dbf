' Holds a student's summary and builds a readable class label from the class key. Both
' constructors end by calling ConverteTurma, which fills in the school year, class name and course
' code from TurmaService and CurriculosService only when they were not supplied. It then picks the
' label format depending on whether CursoArtisticoHelper reports the course as articulated
' artistic. The full constructor sets AnoEscolar, NomeTurma and the course code before that call,
' so passing them skips the lookups, while the short constructor leaves them empty and so always
' triggers both lookups.
Namespace DALDTOs
Public Class DTOAlunoDetalhes
    Private _pk_aluno As Integer
    Private _nomeAluno As String

    Public Property pk_aluno As Integer
        Get
            Return _pk_aluno
        End Get
        Set(value As Integer)
            _pk_aluno = value
        End Set
    End Property

    Public ReadOnly Property NomeAluno As String
        Get
            Return _nomeAluno
        End Get
    End Property

    Private _pk_Turma As Integer
    Public Property pk_turma As Integer
        Get
            Return _pk_Turma
        End Get
        Set(value As Integer)
            _pk_Turma = value
        End Set
    End Property

    Private _turma As String

    Public ReadOnly Property Turma As String
        Get
            Return _turma
        End Get
    End Property
    Private _grau As String

    Public Property grau As String
        Get
            ' The getter appends the ordinal sign to the stored text, so a grau of 3 reads back as
            ' "3º".
            Return _grau & "º"
        End Get
        Set(value As String)
            _grau = value
        End Set
    End Property

    Private _codInternoCurso As Integer
    Public Property CodInternoCurso As Integer
        Get
            Return _codInternoCurso
        End Get
        Set(value As Integer)
            _codInternoCurso = value
        End Set
    End Property

    Private m_anoEscolar As String
    Public Property AnoEscolar As String
        Get
            Return m_anoEscolar
        End Get
        Set(value As String)
            m_anoEscolar = value
        End Set

    End Property
    Private m_nomeTurma As String
    Public Property NomeTurma As String
        Get
            Return m_nomeTurma
        End Get
        Set(value As String)
            m_nomeTurma = value
        End Set
    End Property

    Private Sub ConverteTurma(pk_turma As Integer)
        _pk_Turma = pk_turma
        Dim svTurma As New TalroZo.EnsinoBasico.TurmaService
        ' The class record is read only when no school year is set, and then NomeTurma and
        ' AnoEscolar are both overwritten from it.
        If String.IsNullOrEmpty(AnoEscolar) Then
            Dim dadosTurma As DTOTurmas = svTurma.DaTurma(pk_turma)
            NomeTurma = dadosTurma.NomeTurma
            AnoEscolar = dadosTurma.AnoEscolar
        End If

        ' For an Integer, comparing with Nothing tests for 0, so a course code of 0 makes it fetch
        ' the course of this class.
        If CodInternoCurso = Nothing Then

            CodInternoCurso = New TalroZo.EnsinoBasico.CurriculosService().DaCursoDaTurma(pk_turma).CodigoInterno
        End If

        Dim EArtisto As Boolean = CursoArtisticoHelper.EArtisticoArticulado(CodInternoCurso)
        ' Articulated artistic courses get a label converted from the school year; otherwise year
        ' "7" and class "A" give "7º A".
        If EArtisto Then

            _turma = CursoArtisticoHelper.ConverteAnosGrau(AnoEscolar)
            _turma &= " " & NomeTurma
        Else
            _turma = AnoEscolar & "º" & " " & NomeTurma
        End If


    End Sub
    Public Sub New(pk_aluno As Integer, grau As Integer, pk_turma As Integer, nomAluno As String, cursoCodInterno As Integer, _AnoEscolar As String, _NomeTurma As String)
        m_anoEscolar = _AnoEscolar
        m_nomeTurma = _NomeTurma
        Me.pk_aluno = pk_aluno
        _nomeAluno = nomAluno
        Me.grau = grau.ToString
        _codInternoCurso = cursoCodInterno
        ConverteTurma(pk_turma)
    End Sub
    Public Sub New(pk_aluno As Integer, grau As Integer, pk_turma As Integer)

        ' The label is built here before pk_aluno and grau are assigned; the name is not set by
        ' this constructor.
        ConverteTurma(pk_turma)
        Me.pk_aluno = pk_aluno
        Me.grau = grau.ToString
    End Sub
End Class
End Namespace
