Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Public Class ComparadorDTODescontosCGATests

    ''' <summary>
    ''' Builds a CGA deduction in which only the effect date, given as text, and the situation code
    ''' vary. Every other constructor field is zero, empty or False.
    ''' </summary>
    Private Shared Function Desconto(DataEfeito As String, CodigoSituacao As String) As DTOVencimentoDescontoCGA
        Return New DTOVencimentoDescontoCGA(0, 0, "", 0, CodigoSituacao, 0, 0, "", 0, 0, 0, 0, 0, 0, DataEfeito, 0, 0, False, "")
    End Function

    <Fact>
    Public Sub TwoDeductionsOnTheSameDateWithNoSituationCodeCompareEqual()
        Dim comparador As New ComparadorDTODescontosCGA()

        Assert.Equal(0, comparador.Compare(Desconto("01-01-2020", ""), Desconto("01-01-2020", "")))
    End Sub

End Class
