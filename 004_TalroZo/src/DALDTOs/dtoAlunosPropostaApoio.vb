' Describes one support proposal for a student in a subject, with class, course, year, group, type
' and the dates it was proposed, evaluated, accepted, started and finished. The constructor fills
' the identifiers, names and dates. estado, fundamento, avaliacao, aprovacao and lista are left
' unset and stay Nothing until a caller assigns them.
Imports System.Web

Namespace DALDTOs
Public Class dtoAlunosPropostaApoio
    Public Property pk_FichaApoio As Integer
    Public Property idTurma As Integer
    Public Property turma As String
    Public Property pk_Aluno As Integer
    Public Property nomeAluno As String
    Public Property pk_disciplina As Integer
    Public Property nomeDisciplina As String
    Public Property estado As String
    Public Property idCurso As Integer
    Public Property idAno As Integer
    Public Property ano As String
    Public Property numeroProcesso As Integer
    Public Property propostoEm As Nullable(Of DateTime)
    Public Property avaliadoEm As Nullable(Of DateTime)
    Public Property aceiteEm As Nullable(Of DateTime)
    Public Property TerminadoEm As Nullable(Of DateTime)
    Public Property IniciadoEm As Nullable(Of DateTime)
    Public Property fundamento As String
    Public Property avaliacao As String
    Public Property aprovacao As String
    Public Property grupo As String
    Public Property idTipo As Integer
    ''' <summary>
    ''' Starts as Nothing rather than an empty list, so callers must assign it before adding items
    ''' or iterating.
    ''' </summary>
    Public Property lista As List(Of dtoDificuldades)

    ''' <summary>
    ''' Six Integer identifiers follow pkFichaApoio in a row, and the nullable dates are split
    ''' between the middle and the end of the list, so a misplaced argument of the same type
    ''' compiles and lands in the wrong property.
    ''' </summary>
    Public Sub New(ano As String, nomeAluno As String, nomeDisciplina As String, turma As String, propostoEm As Nullable(Of DateTime), avaliadoEm As Nullable(Of DateTime), aceiteEm As Nullable(Of DateTime), pkFichaApoio As Integer, idDisciplina As Integer, idAluno As Integer, idTurma As Integer, idCurso As Integer, idAno As Integer, grupo As String, idTipo As Integer, iniciadoEm As Nullable(Of DateTime), terminadoEm As Nullable(Of DateTime), numeroProcesso As Integer)
        Me.idAno = idAno
        Me.ano = ano
        Me.nomeAluno = nomeAluno
        Me.nomeDisciplina = nomeDisciplina
        Me.turma = turma
        Me.propostoEm = propostoEm
        Me.avaliadoEm = avaliadoEm
        Me.aceiteEm = aceiteEm
        Me.pk_FichaApoio = pkFichaApoio
        ' idDisciplina and idAluno are stored under the pk_ names.
        Me.pk_disciplina = idDisciplina
        Me.pk_Aluno = idAluno
        Me.idTurma = idTurma
        Me.idCurso = idCurso
        Me.grupo = grupo
        Me.idTipo = idTipo
        Me.TerminadoEm = terminadoEm
        Me.IniciadoEm = iniciadoEm
        Me.numeroProcesso = numeroProcesso
    End Sub

End Class
End Namespace
