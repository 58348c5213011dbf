' Holds an enrolment key, student key, name and process number, assigned positionally by the
' constructor without checks, so a Nothing name passes through.
Namespace DALDTOs
    Public Class DTOAlunoEMatricula
        Public Property PK_Matricula As Integer
        Public Property PK_Aluno As Integer
        Public Property Nome As String
        Public Property Processo As Integer

        Public Sub New(pkMatricula As Integer, pkAluno As Integer, nome As String, processo As Integer)
            PK_Matricula = pkMatricula
            PK_Aluno = pkAluno
            Me.Nome = nome
            Me.Processo = processo
        End Sub
    End Class
End Namespace
