Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOAlunosTurma
    Implements IComparer(Of DTOListaAlunosDirectorTurma)

    Public Function Compare(x As DTOListaAlunosDirectorTurma, y As DTOListaAlunosDirectorTurma) As Integer Implements IComparer(Of DTOListaAlunosDirectorTurma).Compare

        Dim us As New UtilService

        If UCase(us.StripAccents(x.NomeAluno)) = UCase(us.StripAccents(y.NomeAluno)) Then ' X é igual a Y
            Return 0
        ElseIf x.NomeAluno = "" Then
            ' The names already differ after normalising, so an empty x sorts before y. For
            ' example, "" against "Rui" returns -1.
            Return -1
        ElseIf y.NomeAluno = "" Then
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeAluno)) > UCase(us.StripAccents(y.NomeAluno)) Then ' X é maior que Y
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeAluno)) < UCase(us.StripAccents(y.NomeAluno)) Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
