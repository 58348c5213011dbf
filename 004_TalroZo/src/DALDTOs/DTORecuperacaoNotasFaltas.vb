' Records the deleted grades and absences of one discipline for a student. It holds the record
' key, discipline id and name, two presence flags, lists of deleted grade and absence entries, a
' curriculum matrix id, a class name, and when and by whom the deletion was made. Everything is
' supplied at once through the constructor.
Imports InovarDal.DALENSINOBASICO

Namespace DALDTOs
Public Class DTORecuperacaoNotasFaltas
    Public Property Pk_AlunoFaltasNotasApagadas As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeDisciplina As String
    Public Property TemNotas As Boolean
    Public Property TemFaltas As Boolean
    Public Property ListaNotas As List(Of MatriculaNotasApagada)
    Public Property ListaFaltas As List(Of MatriculaFaltasApagada)
    Public Property Fk_MatrizCurricular As Integer
    Public Property NomeTurma As String
    Public Property DeletedOn As DateTime
    Public Property DeletedBy As String

    ''' <summary>
    ''' The lists are stored as the same references passed in, so later changes made through those
    ''' references are visible here. TemNotas and TemFaltas are taken as given and are never
    ''' compared with the lists.
    ''' </summary>
    Public Sub New(idAlunoFaltasNotasApagadas As Integer, idDisciplina As Integer, nomeDisciplina As String, tNotas As Boolean, tFaltas As Boolean, lNotas As List(Of MatriculaNotasApagada), lFaltas As List(Of MatriculaFaltasApagada), idMatrizCurricular As Integer, nomeTurma As String, deletedOn As DateTime, deletedBy As String)
        Pk_AlunoFaltasNotasApagadas = idAlunoFaltasNotasApagadas
        Fk_Disciplina = idDisciplina
        Me.NomeDisciplina = nomeDisciplina
        Me.TemNotas = tNotas
        Me.TemFaltas = tFaltas
        Me.ListaNotas = lNotas
        Me.ListaFaltas = lFaltas
        Me.Fk_MatrizCurricular = idMatrizCurricular
        Me.NomeTurma = nomeTurma
        Me.DeletedOn = deletedOn
        Me.DeletedBy = deletedBy
    End Sub
End Class
End Namespace
