' Three property-only classes carry enrolment data and have no behaviour of their own.
' AlunoMatriculaDisciplina inherits AlunoMatricula, so one of its objects holds the
' enrolment-level fields together with the fields of a single line. AlunoDisciplina stands alone
' and reuses some of the same names.
Namespace EnsinoArtistico.DTO
Public Class AlunoMatricula

    Public Property IdMatricula As Integer
    Public Property IdAluno As Integer
    Public Property Processo As Integer
    Public Property NumeroOrdem As Integer
    Public Property Nome As String
    Public Property Grau As String
    Public Property IdSituacao As Integer
    Public Property Situacao As String
    ''' <summary>
    ''' The date is kept as text, so this class does no date parsing or validation.
    ''' </summary>
    Public Property DataSituacao As String
    Public Property Curso As String
    Public Property IdCurso As Integer
    Public Property IdEE As Integer
    Public Property Regime As String

End Class

''' <summary>
''' Through inheritance, each instance repeats the parent's header values for its one line.
''' </summary>
Public Class AlunoMatriculaDisciplina
    Inherits AlunoMatricula

    Public Property IdLinhaMatricula As Integer
    Public Property IdOfertaCurricular As Integer
    Public Property IdOfertaTurno As Integer
    Public Property IdSituacaoDisciplina As Integer
    Public Property SituacaoDisciplina As String
    Public Property DataSituacaoDisciplina As String
    Public Property ProfessorLecionaIndividual As Boolean

End Class


Public Class AlunoDisciplina

    Public Property IdLinhaMatricula As Integer
    Public Property IdOfertaCurricular As Integer
    Public Property IdDisciplina As Integer
    Public Property Disciplina As String
    Public Property IdOfertaTurno As Integer
    Public Property NumeroTurno As Integer
    Public Property IdSituacao As Integer
    Public Property Situacao As String
    ''' <summary>
    ''' Grau is an Integer here but a String in AlunoMatricula, so copying between the two needs a
    ''' conversion.
    ''' </summary>
    Public Property Grau As Integer
    Public Property IdGrupoOpcaoDisciplinar As Integer
    Public Property IdTipoDisciplina As Integer

End Class

End Namespace
