Imports TalroZo.Pessoal

''' <summary>
''' The payroll's rules by month and year (Pessoal.UtilVencimentosService): an additional month is
''' coded with a prefix before its month and counts as that month.
''' </summary>
Public Class UtilVencimentosServiceTests

    <Fact>
    Public Sub APayslipMonthIsNamedWithTheOrderOfItsAdditionalMonth()
        Assert.Equal("Março", UtilVencimentosService.DaNomeMesVencimento(3))
        Assert.Equal("Março (2)", UtilVencimentosService.DaNomeMesVencimento(23))
        Assert.Equal("DEZEMBRO (6)", UtilVencimentosService.DaNomeMesVencimento(612, Maiusculas:=True))
    End Sub

    <Fact>
    Public Sub AnAdditionalMonthCountsAsItsMonthForTheDatedRules()
        Assert.Equal(12, UtilVencimentosService.GetMesNormalDoMesAdicional(412))
        Assert.Equal({23, 33, 43, 53, 63, 73, 83, 93}, UtilVencimentosService.DaCodigosMesesAdicionais(3))
        Assert.True(UtilVencimentosService.checkIRSAposJunho2014(2014, 26))
        Assert.False(UtilVencimentosService.checkIRSAposJunho2014(2014, 45))
        Assert.True(UtilVencimentosService.checkIRSAposJunho2014(2015, 1))
        Assert.Equal(675.0, UtilVencimentosService.GetValorMinimoReferenciaAplicacaoTaxaReducao(2014, 25))
        Assert.Equal(1500.0, UtilVencimentosService.GetValorMinimoReferenciaAplicacaoTaxaReducao(2014, 6))
    End Sub

    <Fact>
    Public Sub TheEmployerRatesAndFundingCodesChangeWithTheYear()
        Assert.Equal(0.2, UtilVencimentosService.GetTaxaCGAEntidadePatronal(2013))
        Assert.Equal(0.2375, UtilVencimentosService.GetTaxaCGAEntidadePatronal(2014))
        Assert.Equal(121, UtilVencimentosService.GetFF242(2018))
        Assert.Equal(242, UtilVencimentosService.GetFF242(2019))
        Assert.Equal(500.0, UtilVencimentosService.AplicaTaxaAValor(1000, 0.5))
    End Sub

    <Fact>
    Public Sub TheEmployerPaysTwoAndAHalfPerCentToAdseAndTheGeneralSocialSecurityRateForCgaSubscribers()
        Assert.Equal(0.025, UtilVencimentosService.DaTaxaADSEEntidadePatronal(False, 2024, 3))
        Assert.Equal(23.75, UtilVencimentosService.DaTaxaEntidadeSS_FuncDescontamCGA(2024, True, 1, 3))
    End Sub


End Class
