Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOAlunosTurmaProcesso
    Implements IComparer(Of DTOListaAlunosDirectorTurma)

    Public Function Compare(x As DTOListaAlunosDirectorTurma, y As DTOListaAlunosDirectorTurma) As Integer Implements IComparer(Of DTOListaAlunosDirectorTurma).Compare

        ' Two equal Processo values tie, including two zeros.
        If x.Processo = y.Processo Then ' X é igual a Y
            Return 0
        ElseIf x.Processo = 0 Then
            Return -1
        ElseIf y.Processo = 0 Then
            Return 1
        ElseIf x.Processo > y.Processo Then ' X é maior que Y
            Return 1
        ElseIf x.Processo < y.Processo Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function


End Class
