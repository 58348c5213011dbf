Imports BriteRix.DAL
Imports BriteRix.DALDTOs

Namespace DALDTOs
Public Class ComparadorDTOMedidasCorretivas
    Implements IComparer(Of DTOMedidasCorretivasRecuperacao)

    Public Function Compare(x As DTOMedidasCorretivasRecuperacao, y As DTOMedidasCorretivasRecuperacao) As Integer Implements IComparer(Of DTOMedidasCorretivasRecuperacao).Compare

        Dim us As New UtilService

        ' Only the date part of Data_Medida counts, newest first, so times within one day never
        ' change the order.
        If UtilService.CDateMinha(x.Data_Medida).Date > UtilService.CDateMinha(y.Data_Medida).Date Then ' X é maior que Y
            Return -1
        ElseIf UtilService.CDateMinha(x.Data_Medida).Date < UtilService.CDateMinha(y.Data_Medida).Date Then ' X é menor que Y
            Return 1
        ElseIf UCase(us.StripAccents(x.Nome_Disciplina)) > UCase(us.StripAccents(y.Nome_Disciplina)) Then ' X é maior que Y
            Return 1
        ElseIf UCase(us.StripAccents(x.Nome_Disciplina)) < UCase(us.StripAccents(y.Nome_Disciplina)) Then ' X é menor que Y
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
End Namespace
