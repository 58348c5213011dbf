Imports TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Dias

Public Class DiasLectivosTests

    <Fact>
    Public Sub TheLectiveDatesAreTheTermsWorkingDaysWithoutHolidays()
        ' Thu 2023-10-05 is a holiday; 7-8 Oct is a weekend; the second term is one Monday.
        Dim termos = {Tuple.Create(#10/4/2023#, #10/9/2023#), Tuple.Create(#1/8/2024#, #1/8/2024#)}
        Dim feriados As New Dictionary(Of DateTime, String) From {{#10/5/2023#, "Implantação da República"}}

        Dim datas = Service.DiasUteis(termos, feriados)

        Assert.Equal({#10/4/2023#, #10/6/2023#, #10/9/2023#, #1/8/2024#}, datas)
    End Sub

End Class
