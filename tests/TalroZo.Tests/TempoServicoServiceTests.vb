Imports TalroZo.Pessoal

''' <summary>The staff's service time (Pessoal.TempoServicoService): days elapsed, school years and holidays.</summary>
Public Class TempoServicoServiceTests

    <Fact>
    Public Sub ServiceDaysCountTheFirstDayNotTheLastAndShrinkForPartTime()
        Dim S As New TempoServicoService
        ' Thirty days, counting the first day but not the last. With hours 22 against 11 and the
        ' part-time flag, the days are halved to 15.
        Assert.Equal(30, S.DaTempoDecorrido(#9/1/2024#, #10/1/2024#, 35, 35, False, 2024))
        Assert.Equal(15, S.DaTempoDecorrido(#9/1/2024#, #10/1/2024#, 22, 11, True, 2024))
        ' An end before the start yields 0, not a negative count.
        Assert.Equal(0, S.DaTempoDecorrido(#10/1/2024#, #9/1/2024#, 35, 35, False, 2024))
    End Sub

    <Fact>
    Public Sub APeriodSplitsIntoSchoolYearsFromSeptemberToAugust()
        Dim S As New TempoServicoService
        ' Each tuple holds the school year, its start and its end. The first and last are clipped
        ' to the given dates, and the middle one spans a whole year.
        Dim Anos = S.GetAnosLetivos_PorDataInicioFim(#3/15/2023#, #10/10/2024#)
        Assert.Equal({2022, 2023, 2024}, Anos.Select(Function(a) a.Item1).ToArray())
        Assert.Equal(Tuple.Create(2022, #3/15/2023#, #8/31/2023#), Anos(0))
        Assert.Equal(Tuple.Create(2023, #9/1/2023#, #8/31/2024#), Anos(1))
        Assert.Equal(Tuple.Create(2024, #9/1/2024#, #10/10/2024#), Anos(2))
    End Sub

    <Fact>
    Public Sub HolidaysAreTwentyTwoDaysPlusOnePerTenYearsOfService()
        Dim S As New TempoServicoService
        ' 3649 days falls just short of ten years and gives 22, while 7300 days gives two extra
        ' days, 24.
        Assert.Equal(22, S.GetTotalFeriasConcedidas(0, 1, False, 2024, "", 3649, #12/31/2024#))
        Assert.Equal(24, S.GetTotalFeriasConcedidas(0, 1, False, 2024, "", 7300, #12/31/2025#))
        ' A line ending within the year grants two days per month, up to the 22.
        Assert.Equal(8, S.GetTotalFeriasConcedidas(0, 1, False, 2024, "", 100, #4/30/2024#))
        ' Nearly twelve months would give more than 22, so the cap applies.
        Assert.Equal(22, S.GetTotalFeriasConcedidas(0, 1, False, 2024, "", 100, #12/15/2024#))
    End Sub

End Class
