' Sorts DTOAlunoTurmaParaEmail rows ascending by NomeAluno after us.StripAccents and UCase, so
' names that differ only in case compare equal and an empty name goes first.
Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOAlunosTurmaEmail
    Implements IComparer(Of DTOAlunoTurmaParaEmail)

    Public Function Compare(x As DTOAlunoTurmaParaEmail, y As DTOAlunoTurmaParaEmail) As Integer Implements IComparer(Of DTOAlunoTurmaParaEmail).Compare

        Dim us As New UtilService

        If UCase(us.StripAccents(x.NomeAluno)) = UCase(us.StripAccents(y.NomeAluno)) Then ' X é igual a Y
            Return 0
        ElseIf x.NomeAluno = "" Then
            Return -1
        ElseIf y.NomeAluno = "" Then
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeAluno)) > UCase(us.StripAccents(y.NomeAluno)) Then ' X é maior que Y
            ' For example, "Rui" against "ana" compares "RUI" with "ANA", so x goes after y.
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeAluno)) < UCase(us.StripAccents(y.NomeAluno)) Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function
End Class
