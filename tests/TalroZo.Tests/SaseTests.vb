Imports TalroZo.DALDTOsSASE

Public Class SaseTests

    Private Shared Function Movimento(numDoc As Integer, data As Date) As DTOFolhaDeCofreRecBancaria
        Return New DTOFolhaDeCofreRecBancaria(numDoc, 0, 1, "Movimento " & numDoc, numDoc, 0, "", 0, 0, 10, 0, data, "", "", 1)
    End Function

    <Fact>
    Public Sub TheBankReconciliationListsTheMovementsBySheetDateThenByDocumentNumber()
        Dim lista As New List(Of DTOFolhaDeCofreRecBancaria) From {
            Movimento(7, New Date(2024, 3, 2)), Movimento(3, New Date(2024, 3, 2)), Movimento(9, New Date(2024, 2, 28))}

        lista.Sort(New ComparadorDTOReconciliacaoBancaria)

        Assert.Equal({9, 3, 7}, lista.Select(Function(m) m.NumDoc))
    End Sub

End Class
