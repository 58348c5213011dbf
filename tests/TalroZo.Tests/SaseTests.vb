Imports TalroZo.DALDTOsSASE

Public Class SaseTests

    Private Shared Function Movimento(numDoc As Integer, data As Date) As DTOFolhaDeCofreRecBancaria
        Return New DTOFolhaDeCofreRecBancaria(numDoc, 0, 1, "Movimento " & numDoc, numDoc, 0, "", 0, 0, 10, 0, data, "", "", 1)
    End Function

    Private Shared Function Candidatura(nomeAluno As String) As DTOCandidatura
        Return New DTOCandidatura(0, 0, 0, 0, nomeAluno, 0, "", 0, "", 0, 0, "", 0, False, 0, "", False, 0, 0, False, False, False, False, False, False, False, "", 2024, False, 0, "", False, False, False, Date.Today)
    End Function

    <Fact>
    Public Sub TheBankReconciliationListsTheMovementsBySheetDateThenByDocumentNumber()
        Dim lista As New List(Of DTOFolhaDeCofreRecBancaria) From {
            Movimento(7, New Date(2024, 3, 2)), Movimento(3, New Date(2024, 3, 2)), Movimento(9, New Date(2024, 2, 28))}

        lista.Sort(New ComparadorDTOReconciliacaoBancaria)

        Assert.Equal({9, 3, 7}, lista.Select(Function(m) m.NumDoc))
    End Sub

    <Fact>
    Public Sub TheApplicationsAreListedByPupilNameAndTheChoicesByTheirText()
        Dim candidaturas As New List(Of DTOCandidatura) From {Candidatura("Rui"), Candidatura(Nothing), Candidatura("Ana")}
        candidaturas.Sort(New ComparadorDTOListasCandidaturas)
        Assert.Equal({Nothing, "Ana", "Rui"}, candidaturas.Select(Function(c) c.Nome_Aluno))

        Dim escolas As New List(Of DALDTOs.DTOGenericoComboBoxListas) From {New DALDTOs.DTOGenericoComboBoxListas(2, "EB Sul"), New DALDTOs.DTOGenericoComboBoxListas(1, "EB Norte")}
        escolas.Sort(New ComparadorDTOGenericoComboBoxListas)
        Assert.Equal({1, 2}, escolas.Select(Function(e) e.PK_Tabela))
    End Sub

    <Fact>
    Public Sub ThePophTierCodesReadPochFrom2018On()
        Dim escaloes As New SASE.EscaloesService
        Assert.Equal("POPHA", escaloes.GetConversionTipoEscalaoPOPH(2017, "POPHA"))
        Assert.Equal("POCHA", escaloes.GetConversionTipoEscalaoPOPH(2018, "POPHA"))
    End Sub

End Class
