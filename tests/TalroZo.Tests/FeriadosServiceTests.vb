Imports TalroZo.GLOBAL_

Public Class FeriadosServiceTests

    <Fact>
    Public Sub TheSchoolYearsNationalHolidaysRunFromSeptemberToAugust()
        Dim feriados = FeriadosService.FeriadosNacionais(2023)

        ' 5 Oct, 1 Nov, 1 Dec, 8 Dec, 25 Dec, 1 Jan, Good Friday, Easter, 25 Apr, 1 May, Corpus Christi, 10 Jun, 15 Aug.
        Assert.Equal(13, feriados.Count)
        Assert.Equal(New Date(2023, 10, 5), feriados.First())
        Assert.Equal(New Date(2024, 8, 15), feriados.Last())
        Assert.Contains(New Date(2024, 3, 29), feriados)
        Assert.Contains(New Date(2024, 3, 31), feriados)
        Assert.Contains(New Date(2024, 5, 30), feriados)
        Assert.DoesNotContain(New Date(2023, 8, 15), feriados)
    End Sub

End Class
