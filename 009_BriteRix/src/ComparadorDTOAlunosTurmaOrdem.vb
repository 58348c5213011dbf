Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOAlunosTurmaOrdem
    Implements IComparer(Of DTOListaAlunosDirectorTurma)

    Public Function Compare(x As DTOListaAlunosDirectorTurma, y As DTOListaAlunosDirectorTurma) As Integer Implements IComparer(Of DTOListaAlunosDirectorTurma).Compare

        ' Two equal NumOrdem values tie, including two zeros.
        If x.NumOrdem = y.NumOrdem Then ' X é igual a Y
            Return 0
        ElseIf x.NumOrdem = 0 Then
            Return -1
        ElseIf y.NumOrdem = 0 Then
            Return 1
        ElseIf x.NumOrdem > y.NumOrdem Then ' X é maior que Y
            Return 1
        ElseIf x.NumOrdem < y.NumOrdem Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If
    End Function

End Class
