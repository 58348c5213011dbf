' Holds a turma id, its ano id and a combined display name.
Namespace DALDTOs
    Public Class DTOTurmaSimples
        Public Property IdTurma() As Integer
        Public Property IdAno() As Integer
        Public Property NomeTurmaComAno() As String
    End Class

End Namespace
