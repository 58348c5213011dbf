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

    Private Shared Function Escalao(Taxa As Double, Parcela As Double, Formula As Double(), PorDependente As Double, Optional PorDependentes As Double() = Nothing) As DataRow
        Dim T As New DataTable
        For Each C In {"Dep0", "Dep1", "Dep2", "Dep3", "Dep4", "Dep5Mais", "TxMarginalMaxima", "ParcelaAbater", "ParcelaAbaterX1", "ParcelaAbaterX2", "ParcelaAbaterX3", "ParcelaAdicionalAbaterDep"}
            T.Columns.Add(C, GetType(Double))
        Next
        T.Columns.Add("ParcelaAbaterComFormula", GetType(Boolean))
        Dim D As Double() = If(PorDependentes, {0.0, 0, 0, 0, 0, 0})
        Dim X As Double() = If(Formula, {0.0, 0, 0})
        Return T.Rows.Add(D(0), D(1), D(2), D(3), D(4), D(5), Taxa, Parcela, X(0), X(1), X(2), PorDependente, Formula IsNot Nothing)
    End Function

    Private Shared Function Retencao(R As DataRow, Dependentes As Integer, Tributavel As Double) As Double
        Dim Parcela As Double
        Dim Taxa As Double = UtilVencimentosService.TaxaDoEscalaoIRS(R, Dependentes, Tributavel, Parcela)
        Return UtilVencimentosService.RetencaoIRS(Tributavel, Taxa, Parcela)
    End Function

    <Fact>
    Public Sub IrsIsTheBracketsMarginalRateLessItsDeductionAndThePerDependantDeduction()
        ' The 2024 mainland table I: up to 935 euros 13.25% less 13.25% x 2.6 x (1,135.39 - R), up to 1,765 euros
        ' 26% less 186.66, and 21.43 less per dependant; to the euro below, never below zero.
        Dim Formula As DataRow = Escalao(13.25, 0, {13.25, 2.6, 1135.39}, 21.43)
        Dim Fixa As DataRow = Escalao(26, 186.66, Nothing, 21.43)
        Dim Parcela As Double
        Assert.Equal(0.1325, UtilVencimentosService.TaxaDoEscalaoIRS(Formula, 0, 900, Parcela))
        Assert.Equal(38.0, Retencao(Formula, 0, 900))
        Assert.Equal(16.0, Retencao(Formula, 1, 900))
        Assert.Equal(0.0, Retencao(Formula, 2, 830))
        Assert.Equal(203.0, Retencao(Fixa, 0, 1500))
        Assert.Equal(160.0, Retencao(Fixa, 2, 1500))
        ' The tables before July 2023: a rate by number of dependants and no deduction.
        Assert.Equal(105.0, Retencao(Escalao(0, 0, Nothing, 0, {11.5, 10.5, 9.5, 8.5, 7.5, 6.5}), 1, 1000))
    End Sub

End Class
