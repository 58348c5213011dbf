Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOMatriculaDeAlunoEmModulo
    Implements IComparer(Of DTOMatriculaDeAlunoEmModulo)

    Public Function Compare(x As DTOMatriculaDeAlunoEmModulo, y As DTOMatriculaDeAlunoEmModulo) As Integer Implements IComparer(Of DTOMatriculaDeAlunoEmModulo).Compare

        ' Two equal Ordem values tie, including two zeros.
        If x.Ordem = y.Ordem Then ' X é igual a Y
            Return 0
        ElseIf x.Ordem = 0 Then
            Return -1
        ElseIf y.Ordem = 0 Then
            Return 1
        ElseIf x.Ordem > y.Ordem Then ' X é maior que Y
            Return 1
        ElseIf x.Ordem < y.Ordem Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
