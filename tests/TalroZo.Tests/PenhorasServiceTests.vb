Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

''' <summary>Garnishments of pay (Pessoal.PenhorasService): the Civil Procedure Code's limits and the incidence.</summary>
Public Class PenhorasServiceTests

    <Fact>
    Public Sub TwoThirdsOfTheNetPayAreKeptBetweenOneAndThreeMinimumWages()
        Dim S As New PenhorasService
        ' Net 1500: two thirds (1000) kept, 500 can be seized.
        Assert.Equal(Tuple.Create(1000.0, 500.0), S.GetValorMaximoParaDescontoPenhora(1500, 0, 820, 1500, 1000))
        ' Net 900: two thirds (600) are below the minimum wage, which is kept.
        Assert.Equal(Tuple.Create(820.0, 80.0), S.GetValorMaximoParaDescontoPenhora(900, 0, 820, 900, 600))
        ' Net 6000: two thirds (4000) are above three minimum wages (2460).
        Assert.Equal(Tuple.Create(2460.0, 3540.0), S.GetValorMaximoParaDescontoPenhora(6000, 0, 820, 6000, 4000))
        ' A net pay below the minimum wage is all kept.
        Assert.Equal(Tuple.Create(600.0, 0.0), S.GetValorMaximoParaDescontoPenhora(600, 0, 820, 600, 400))
    End Sub

    <Fact>
    Public Sub TheIncidenceTakesTheListedAllowancesLessTheMandatoryDeductions()
        Dim S As New PenhorasService
        Dim Abonos As New List(Of DTOVencimentoAbono) From {
            New DTOVencimentoAbono With {.FK_Abono = 1, .Valor_Abono = 1000}, New DTOVencimentoAbono With {.FK_Abono = 2, .Valor_Abono = 300}}
        Dim Descontos As New List(Of DTOVencimentoDesconto) From {
            New DTOVencimentoDesconto With {.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.IRS, .Valor_Desconto = 100},
            New DTOVencimentoDesconto With {.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.SeguracaSocial, .Valor_Desconto = 110},
            New DTOVencimentoDesconto With {.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.ADSE_AP, .Valor_Desconto = 35},
            New DTOVencimentoDesconto With {.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.Penhora, .Valor_Desconto = 200},
            New DTOVencimentoDesconto With {.Tipo_Desconto = 20, .Valor_Desconto = 15}}
        Assert.Equal(Tuple.Create(1000.0, 245.0), S.GetAbonosDescontosParaValorIncidencia(1, 2024, 3, Abonos, Descontos, New List(Of Integer) From {1}))
        ' No allowance listed: all of them.
        Assert.Equal(1300.0, S.GetAbonosDescontosParaValorIncidencia(1, 2024, 3, Abonos, Descontos, New List(Of Integer)).Item1)
    End Sub

End Class
