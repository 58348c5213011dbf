Imports TalroZo.Horarios

Public Class Hor2Tests

    <Fact>
    Public Sub AWeekIsCopiedToTheSameWeekdayOfEveryOtherWeekInTheRangeButItsOwn()
        Dim segunda As New Date(2026, 10, 5)
        Dim datas = CopiaHorarioService.DatasDeCopia(segunda, New Date(2026, 9, 28), New Date(2026, 10, 26), False)
        Assert.Equal({New Date(2026, 9, 28), New Date(2026, 10, 12), New Date(2026, 10, 19), New Date(2026, 10, 26)}, datas)
    End Sub

    <Fact>
    Public Sub AlternateWeeksKeepTheSourceWeeksParity()
        Dim segunda As New Date(2026, 10, 5)
        Dim datas = CopiaHorarioService.DatasDeCopia(segunda, New Date(2026, 9, 20), New Date(2026, 11, 2), True)
        Assert.Equal({New Date(2026, 9, 21), New Date(2026, 10, 19), New Date(2026, 11, 2)}, datas)
    End Sub

    <Fact>
    Public Sub VocationalAbsencesAreCountedByKindWithEveryKindPresent()
        Dim contagem = BriteRix.DAL.FaltasService.ContaPorTipo({1, 1, 4, 2, 9})
        Assert.Equal(2, contagem(BriteRix.DAL.TipoFaltasEnum.FaltaNaoJustificadaAoTempoLectivo))
        Assert.Equal(1, contagem(BriteRix.DAL.TipoFaltasEnum.FaltajUSTIFICADAaoDia))
        Assert.Equal(1, contagem(BriteRix.DAL.TipoFaltasEnum.FaltaMaterial))
        Assert.Equal(0, contagem(BriteRix.DAL.TipoFaltasEnum.FaltaPontualidade))
    End Sub

    <Fact>
    Public Sub ThePortaria235SettingIsStoredOneAboveItsValue()
        Assert.Equal(0, BriteRix.Services.ApplicationHelper.TipoMXPortaria235(1))
        Assert.Equal(2, BriteRix.Services.ApplicationHelper.TipoMXPortaria235(3))
        Assert.Equal(0, BriteRix.Services.ApplicationHelper.TipoMXPortaria235(7))
    End Sub

End Class
