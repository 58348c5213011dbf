' Links an FK_Professor value to a list of DTOAlunosDisciplina entries, created empty.
Namespace DALDTOs
Public Class DTOProfessorAlunos

    Property FK_Professor As Integer
    Property lAlunosDisciplina As List(Of DTOAlunosDisciplina)

    Sub New()
        lAlunosDisciplina = New List(Of DTOAlunosDisciplina)
    End Sub

End Class
End Namespace
