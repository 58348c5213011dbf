Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOPercursoEscolarAluno
    Implements IComparer(Of DTOPercursoEscolarAluno)

    Public Function Compare(x As DTOPercursoEscolarAluno, y As DTOPercursoEscolarAluno) As Integer Implements IComparer(Of DTOPercursoEscolarAluno).Compare

        ' Years are compared as integers, ascending. Two equal values tie, including two zeros.
        If x.AnoLectivo_Inteiro = y.AnoLectivo_Inteiro Then ' X é igual a Y
            Return 0
        ElseIf x.AnoLectivo_Inteiro = 0 Then
            Return -1
        ElseIf y.AnoLectivo_Inteiro = 0 Then
            Return 1
        ElseIf x.AnoLectivo_Inteiro > y.AnoLectivo_Inteiro Then ' X é maior que Y
            Return 1
        ElseIf x.AnoLectivo_Inteiro < y.AnoLectivo_Inteiro Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
