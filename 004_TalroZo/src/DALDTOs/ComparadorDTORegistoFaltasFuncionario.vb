Imports TalroZo.GLOBAL_

Namespace DALDTOs
''' <summary>
''' Orders a staff member's absences by day, then by lesson time and hour.
''' </summary>
Public Class ComparadorDTORegistoFaltasFuncionario
    Implements IComparer(Of DTORegistoFaltasFuncionario)

    Public Function Compare(ByVal x As DTORegistoFaltasFuncionario, ByVal y As DTORegistoFaltasFuncionario) As Integer Implements IComparer(Of DTORegistoFaltasFuncionario).Compare
        If x.DataFalta <> y.DataFalta Then
            Dim r As Integer = UtilService.CDateMinha(x.DataFalta).CompareTo(UtilService.CDateMinha(y.DataFalta))
            If r <> 0 Then Return r
        End If
        If x.Tempo <> y.Tempo Then Return x.Tempo.CompareTo(y.Tempo)
        Return x.Horas.CompareTo(y.Horas)
    End Function
End Class
End Namespace
