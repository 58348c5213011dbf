' Sorts DTOEvento newest first: a later Data returns -1, and an equal Data falls back to
' FK_TempoLectivo, also descending.
Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Namespace DALDTOs
Public Class ComparadorDTOEventoDecrescenteDataTempo
    Implements IComparer(Of DTOEvento)

    Public Function Compare(x As DTOEvento, y As DTOEvento) As Integer Implements IComparer(Of DTOEvento).Compare

        If x.Data > y.Data Then ' X é maior que Y
            Return -1
        ElseIf x.Data < y.Data Then ' X é menor que Y
            Return 1
        ElseIf x.FK_TempoLectivo > y.FK_TempoLectivo Then
            Return -1
        ElseIf x.FK_TempoLectivo < y.FK_TempoLectivo Then
            Return 1
        Else
            Return 0
        End If

    End Function

End Class
End Namespace
