' Orders DTOProfessoresNotificacoes rows by NomeProfessor. Names are compared after
' us.StripAccents and UCase, so case differences alone never split them, and an empty name sorts
' first.
Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Public Class ComparadorDTOProfessores
    Implements IComparer(Of DTOProfessoresNotificacoes)

    Public Function Compare(x As DTOProfessoresNotificacoes, y As DTOProfessoresNotificacoes) As Integer Implements IComparer(Of DTOProfessoresNotificacoes).Compare

        Dim us As New UtilService

        ' This is checked before the empty tests, so two empty names tie with 0 instead of each
        ' claiming first place.
        If UCase(us.StripAccents(x.NomeProfessor)) = UCase(us.StripAccents(y.NomeProfessor)) Then ' X é igual a Y
            Return 0
        ElseIf x.NomeProfessor = "" Then
            Return -1
        ElseIf y.NomeProfessor = "" Then
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeProfessor)) > UCase(us.StripAccents(y.NomeProfessor)) Then ' X é maior que Y
            Return 1
        ElseIf UCase(us.StripAccents(x.NomeProfessor)) < UCase(us.StripAccents(y.NomeProfessor)) Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
