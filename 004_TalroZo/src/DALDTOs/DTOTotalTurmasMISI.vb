' Holds a summary of one turma: its key, two codes, a student total and five independent Boolean
' flags, all set by one constructor. Four flags are auto-implemented properties. The fifth,
' Turma_Profissinal, reads and writes the explicit field _Turma_Profissional, and the constructor
' fills that field directly.
Namespace DALDTOs
Public Class DTOTotalTurmasMISI
    Public Property PK_Turma As Integer
    Public Property CodTurma_MISI As String
    Public Property CodCurso_ME As String
    Public Property Total_Alunos As Integer

    Public Property Turma_Basico As Boolean
    Public Property Turma_Secundario As Boolean
    Public Property Turma_CEF As Boolean
    Public Property Turma_EFA As Boolean

    ''' <summary>
    ''' Explicit storage for Turma_Profissinal; the property name drops one letter, so search for
    ''' both spellings when changing it.
    ''' </summary>
    Private _Turma_Profissional As Boolean
    Public Property Turma_Profissinal As Boolean
        Get
            Return _Turma_Profissional
        End Get
        Set(value As Boolean)
            _Turma_Profissional = value
        End Set
    End Property

    Public Sub New(ByVal PKTurma As Integer, ByVal CodTurmaMISI As String, ByVal CodCursoME As String, ByVal TotalAlunos As Integer,
                  ByVal TurmaBasico As Boolean, ByVal TurmaSecundario As Boolean, ByVal TurmaCEF As Boolean, ByVal TurmaEFA As Boolean, ByVal TurmaProfissional As Boolean)

        ' Each assignment writes the underscore field VB declares for the auto-implemented
        ' property, so no setter runs; nothing stops several flags from being True at once.
        _PK_Turma = PKTurma
        _CodTurma_MISI = CodTurmaMISI
        _CodCurso_ME = CodCursoME
        _Total_Alunos = TotalAlunos
        _Turma_Basico = TurmaBasico
        _Turma_Secundario = TurmaSecundario
        _Turma_CEF = TurmaCEF
        _Turma_EFA = TurmaEFA
        _Turma_Profissional = TurmaProfissional

    End Sub
End Class
End Namespace
