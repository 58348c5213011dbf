Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

Public Class Pay2Tests

    <Fact>
    Public Sub SickDaysAreUnpaidForThreeDaysThenPaidAt90UpToTheThirtiethThenInFull()
        ' The three counts are unpaid days, days paid at 90% and days paid in full. Here 5 new
        ' days with none taken before give 3 unpaid and 2 at 90%.
        Assert.Equal({3, 2, 0}, VencimentosService.DiasDoencaPorPercentagem(5, 0))
        ' 35 days give 3 unpaid, 27 at 90% (up to day 30) and the remaining 5 in full.
        Assert.Equal({3, 27, 5}, VencimentosService.DiasDoencaPorPercentagem(35, 0))
        ' The second argument counts sick days already taken. With 2 taken, only 1 unpaid day is
        ' left, so 3 new days split as 1 unpaid and 2 at 90%.
        Assert.Equal({1, 2, 0}, VencimentosService.DiasDoencaPorPercentagem(3, 2))
        Assert.Equal({0, 0, 0}, VencimentosService.DiasDoencaPorPercentagem(0, 0))
    End Sub

    <Fact>
    Public Sub PayIsProRataOfTheWeeklyScheduleAndNightHoursAddAQuarterOfTheHourlyPay()
        ' 11 hours of a 22-hour schedule give half of 1500. Both 0 and 25 hours fall back to the
        ' full 1500.
        Assert.Equal(750.0, VencimentosService.VencimentoProporcionalHorario(1500, 11, 22))
        Assert.Equal(1500.0, VencimentosService.VencimentoProporcionalHorario(1500, 0, 22))
        Assert.Equal(1500.0, VencimentosService.VencimentoProporcionalHorario(1500, 25, 22))
        ' The daily value is 1500 / 30 = 50.
        Assert.Equal(50.0, VencimentosService.ValorDiario(1500))
        ' 1500 x 12 / (52 x 35) = 9.89 an hour; a quarter of it.
        Assert.Equal(2.47, VencimentosService.ValorHoraNocturna(1500, 35))
        ' A weekly schedule of zero hours gives 0 instead of dividing by zero.
        Assert.Equal(0.0, VencimentosService.ValorHoraNocturna(1500, 0))
    End Sub

    <Fact>
    Public Sub GratificationAndSupplementLinesAreRoundedToTheCentNeverBelowZeroAndTheirPartsFollow()
        Dim Grat As New DTOVencimentoAbono(0, 0, 1, "", "Gratificação", "", 19, False, 0, 10.004, 0)
        Dim Supl As New DTOVencimentoAbono(0, 0, 2, "", "Suplemento", "", 20, False, 0, -3.5, 0)
        Dim Apoio As New DTOVencimentoAbono(0, 0, 3, "", "Apoio extraordinário", "", 20, False, 0, 25.0, 0)
        Dim V As New DTOVencimento With {.Vencimento_Gratificacao = New DTOVencGratificacaoSuplemento(0, 0, 19, 0, 0, 0, 0, 0, 0),
                                         .Vencimento_Suplemento = New DTOVencGratificacaoSuplemento(0, 0, 20, 9, 0, 0, 0, 0, 0),
                                         ._VencimentoApoioExtraord = New DTOVencGratificacaoSuplemento(0, 0, 20, 0, 0, 0, 0, 0, 0)}
        ' After the check, the 10.004 line is rounded to 10.00 and the -3.5 line is raised to 0.
        ' The totals on V follow their lines: gratification 10, supplement 0 (replacing the 9 it
        ' held) and extraordinary support 25.
        Call (New UtilVencimentosNew).Check_Gratificacoes_Suplementos_AcresRemun_Faltas(V, True, 2024, 3, New List(Of DTOVencimentoAbono) From {Grat, Supl, Apoio})
        Assert.Equal(10.0, Grat.Valor_Abono)
        Assert.Equal(0.0, Supl.Valor_Abono)
        Assert.Equal(10.0, V.Vencimento_Gratificacao.Valor_Abono)
        Assert.Equal(0.0, V.Vencimento_Suplemento.Valor_Abono)
        Assert.Equal(25.0, V._VencimentoApoioExtraord.Valor_Abono)
    End Sub

    <Fact>
    Public Sub TeachersIndicesAreCodedByEchelonAndDocumentKindsByTheirInitials()
        ' The index list has 10 entries; index 167 is coded 1 and index 370 is coded 10.
        Dim L As Dictionary(Of String, Integer) = (New ExportacoesService).DaListaIndices_D_ME()
        Assert.Equal(10, L.Count)
        Assert.Equal(1, L("167"))
        Assert.Equal(10, L("370"))
        ' The abbreviation is built from the initials of the words other than "de".
        Assert.Equal("BI", ExportacoesService.SiglaDaDescricao("Bilhete de Identidade"))
        Assert.Equal("CC", ExportacoesService.SiglaDaDescricao("Cartão de Cidadão"))
        Assert.Equal("P", ExportacoesService.SiglaDaDescricao("Passaporte"))
    End Sub

    <Fact>
    Public Sub AProvisionCodeOfACountySchoolIsDescribedByTheSchoolsName()
        Dim Escolas As New List(Of DTOEscolas) From {New DTOEscolas(1, "345678", 2, "Escola Básica da Vila", "", "", 2)}
        Dim S As New ExportacoesService
        ' The code is trimmed before it is matched to a school's code. An empty code gives an
        ' empty text, and so does a code that matches no school when the flag is False.
        Assert.Equal("Escola Básica da Vila", S.DaDescricaoProvimentoFuncionario(" 345678 ", True, 0, Escolas))
        Assert.Equal("", S.DaDescricaoProvimentoFuncionario("", True, 0, Escolas))
        Assert.Equal("", S.DaDescricaoProvimentoFuncionario("999999", False, 0, Escolas))
    End Sub

End Class
