' Holds one student's row for a support sheet printout, with the sheet key, the student and class
' ids, and the names of the student, class, year, group and subject.
Namespace DALDTOs
Public Class DtoApoiosImpressoes
    Public Property pk_FichaApoio() As Integer

    Public Property idAluno() As Integer
    Public Property id_Turma() As Integer
    Public Property nomeAluno() As String
    Public Property turma() As String
    Public Property ano() As String
    Public Property grupo() As String
    Public Property nomeDisciplina() As String

    ''' <summary>
    ''' The parameter order differs from the property order: the class id comes first, and
    ''' disciplina is stored in nomeDisciplina.
    ''' </summary>
    Public Sub New(idTurma As Integer, pk_FichaApoio As Integer, idAluno As Integer, turma As String, disciplina As String, ano As String, nomeAluno As String, grupo As String)
        id_Turma = idTurma
        Me.pk_FichaApoio = pk_FichaApoio
        Me.idAluno = idAluno
        Me.nomeAluno = nomeAluno
        Me.turma = turma
        Me.ano = ano
        Me.grupo = grupo
        Me.nomeDisciplina = disciplina
    End Sub

End Class
End Namespace
