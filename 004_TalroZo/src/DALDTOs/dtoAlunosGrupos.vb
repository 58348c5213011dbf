' Holds one student's support-group record: the support sheet, student, class, subject, school
' year, teacher, group, approval flag, hour counts and start and end dates. The only constructor
' copies each argument into its public property and does nothing else, so every value is exactly
' what the caller passed.
Namespace DALDTOs
Public Class dtoAlunosGrupos
    Public Property idAno As Integer
    Public Property idProfessorApoio As Integer
    Public Property aprovadoPeloExecutico As Boolean
    Public Property professor As String
    Public Property grupo As String
    Public Property idAluno As Integer
    Public Property idFichaApoio As Integer
    Public Property id_Turma As Integer
    Public Property turma As String
    Public Property nomeAluno As String
    Public Property anoEscolar As String
    Public Property nomeDisciplina As String
    Public Property inicio As Nullable(Of DateTime)
    Public Property termo As Nullable(Of DateTime)
    ''' <summary>
    ''' Both hour counts are kept as text, so nothing here checks that they hold numbers.
    ''' </summary>
    Public Property horasFaltas As String
    Public Property horasDadas As String
    Public Property idDisciplina As Integer
    Public Property numeroProcesso As Integer

    ''' <summary>
    ''' Arguments go by position, and termo comes before inicio; both are Nullable DateTime, so
    ''' swapping them still compiles and silently exchanges the start and end dates.
    ''' </summary>
    Public Sub New(idFichaApoio As Integer, idAluno As Integer, nomeAluno As String, nomeDisciplina As String, anoEscolar As String, turma As String, idTurma As Integer, professor As String, horasDadas As String, horasFaltas As String, termo As Nullable(Of DateTime), inicio As Nullable(Of DateTime), grupo As String, aprovadoPeloExecutivo As Boolean, idProfessor As Integer, idDisciplina As Integer, idAno As Integer, numeroProcesso As Integer)

        Me.idFichaApoio = idFichaApoio
        Me.idAluno = idAluno
        Me.nomeAluno = nomeAluno
        Me.nomeDisciplina = nomeDisciplina
        Me.anoEscolar = anoEscolar
        Me.id_Turma = idTurma
        Me.turma = turma
        Me.professor = professor
        Me.horasDadas = horasDadas
        Me.horasFaltas = horasFaltas
        Me.termo = termo
        Me.grupo = grupo
        Me.inicio = inicio
        ' The parameter aprovadoPeloExecutivo fills aprovadoPeloExecutico, and idProfessor below
        ' fills idProfessorApoio.
        Me.aprovadoPeloExecutico = aprovadoPeloExecutivo
        Me.idProfessorApoio = idProfessor
        Me.idDisciplina = idDisciplina
        Me.idAno = idAno
        Me.numeroProcesso = numeroProcesso
    End Sub
End Class
End Namespace
