Imports TalroZo.Pessoal

''' <summary>The payroll's minimum wage and overtime hour (Pessoal.UtilVencimentosNew).</summary>
Public Class UtilVencimentosNewTests

    <Fact>
    Public Sub TheMinimumWageIsTheYearsOfficialValue()
        Dim S As New UtilVencimentosNew
        Assert.Equal(426.0, S.GetValorSalarioMinimoNacional(2008))
        Assert.Equal(485.0, S.GetValorSalarioMinimoNacional(2011))
        Assert.Equal(485.0, S.GetValorSalarioMinimoNacional(2014))
        Assert.Equal(505.0, S.GetValorSalarioMinimoNacional(2015))
        Assert.Equal(820.0, S.GetValorSalarioMinimoNacional(2024))
        Assert.Equal(920.0, S.GetValorSalarioMinimoNacional(2026))
    End Sub

    <Fact>
    Public Sub AnOvertimeHourIsTwelveMonthsOfPayOverFiftyTwoWeeksOfHours()
        Dim S As New UtilVencimentosNew
        ' 1500 * 12 / (52 * 35) = 9.89; part-time staff by their own weekly hours, else by the full-time ones.
        Assert.Equal(9.89, S.GetValorHora_HorasExtras_Let(False, 1500, 2024, 35))
        Assert.Equal(17.31, S.GetValorHora_HorasExtras_NaoLet(20, 35, 1500))
        Assert.Equal(9.89, S.GetValorHora_HorasExtras_NaoLet(0, 35, 1500))
        Assert.Equal(0.0, S.GetValorHora_HorasExtras_Let(False, 1500, 2024, 0))
    End Sub

End Class
