' Sorts DTODisciplinasProfessorMenuSumariosWeb rows by Ordem_Disciplina ascending, with 0 first.
' Rows with the same order are split by FK_OfertaTurno, where 0 goes after any non-zero value.
Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTODisciplinasTurmaMenuSumario
    Implements IComparer(Of DTODisciplinasProfessorMenuSumariosWeb)

    Public Function Compare(x As DTODisciplinasProfessorMenuSumariosWeb, y As DTODisciplinasProfessorMenuSumariosWeb) As Integer Implements IComparer(Of DTODisciplinasProfessorMenuSumariosWeb).Compare
        If x.Ordem_Disciplina = y.Ordem_Disciplina Then ' X é igual a Y 
            ' Within one order, FK_OfertaTurno 0 against 7 gives 1, so the zero row follows. Two
            ' zeros, or two non-zero values, tie.
            If x.FK_OfertaTurno = 0 AndAlso y.FK_OfertaTurno <> 0 Then
                Return 1
            ElseIf y.FK_OfertaTurno = 0 AndAlso x.FK_OfertaTurno <> 0 Then
                Return -1
            End If
            Return 0
        End If

        If x.Ordem_Disciplina = 0 Then
            Return -1
        ElseIf y.Ordem_Disciplina = 0 Then
            Return 1
        ElseIf x.Ordem_Disciplina > y.Ordem_Disciplina Then ' X é maior que Y
            Return 1
        ElseIf x.Ordem_Disciplina < y.Ordem_Disciplina Then ' X é menor que Y
            Return -1
        End If

        Return 0
    End Function 'Compare
End Class
