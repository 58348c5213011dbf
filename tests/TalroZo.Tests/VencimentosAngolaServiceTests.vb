Imports TalroZo.Pessoal

''' <summary>Angola's payroll (Pessoal.VencimentosAngolaService): the months an extra processing covers.</summary>
Public Class VencimentosAngolaServiceTests

    <Fact>
    Public Sub AnExtraProcessingCoversTheMonthAndItsAdditionalMonths()
        Assert.Equal("3, 23, 33, 43, 53, 63, 73, 83, 93", (New VencimentosAngolaService).GetMesParaProcessamentoExtra(3))
    End Sub

End Class
