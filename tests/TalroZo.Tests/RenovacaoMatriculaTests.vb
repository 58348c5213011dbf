Imports TalroZo.DTOConsultas
Imports TalroZo.Importacao.MatriculaElectronica

Public Class RenovacaoMatriculaTests

    ''' <summary>
    ''' A bare subclass, so the abstract renewal can be built with only its class year set.
    ''' </summary>
    Private Class Renovacao
        Inherits AbstractRenovacao
    End Class

    <Fact>
    Public Sub TheAllowanceLevelGivesTheSchoolSupportLevelOfTheFirstThree()
        ' The level is the number found anywhere in the text. Level 1 gives A and level 2 gives B.
        ' Level 4 gets no letter, and a missing text gives 0 and an empty letter.
        Assert.Equal(Tuple.Create(2, "B"), ServiceBase.GetAbono_E_ASE(New DTO.Matricula With {.EscalaoAbonoFamilia = "2.º escalão"}))
        Assert.Equal(Tuple.Create(1, "A"), ServiceBase.GetAbono_E_ASE(New DTO.Matricula With {.EscalaoAbonoFamilia = "Escalão 1"}))
        Assert.Equal(Tuple.Create(4, ""), ServiceBase.GetAbono_E_ASE(New DTO.Matricula With {.EscalaoAbonoFamilia = "4"}))
        Assert.Equal(Tuple.Create(0, ""), ServiceBase.GetAbono_E_ASE(New DTO.Matricula With {.EscalaoAbonoFamilia = Nothing}))
    End Sub

    <Fact>
    Public Sub ThePortalsDatesAreReadInBothLayoutsAndAnythingElseIsNoDate()
        ' Both the day/month/year and the ISO layouts are read. Unreadable text gives 01/01/1900
        ' instead of an error.
        Assert.Equal(New Date(2010, 9, 15), ServiceBase.ParseData("15/09/2010"))
        Assert.Equal(New Date(2010, 9, 15), ServiceBase.ParseData("2010-09-15"))
        Assert.Equal(New Date(1900, 1, 1), ServiceBase.ParseData("amanhã"))
    End Sub

    <Fact>
    Public Sub APhotoThatIsNoBase64IsRefused()
        ' Text that is not Base64 gives an invalid result with no object.
        Dim r = ServiceBase.AjustarFoto("não é uma foto")
        Assert.False(r.IsValid)
        Assert.Null(r.ResultObject)
    End Sub

    <Fact>
    Public Sub ThePassingStudentGoesToTheNextYearButNeverPastThe12th()
        ' 9 goes to 10, but 12 stays at 12.
        Assert.Equal(10, New RenovacaoDecorator(New Renovacao With {.AnoTurma = 9}).DaAnoSeguinte())
        Assert.Equal(12, New RenovacaoDecorator(New Renovacao With {.AnoTurma = 12}).DaAnoSeguinte())
    End Sub

    <Fact>
    Public Sub TheMoralChoiceIsCatholicOrAnotherNamedConfession()
        ' Only with the moral option chosen does "Católica" count as Catholic and any other
        ' non-empty confession count as another. An empty confession counts as neither.
        Assert.True(HelperMatriculasEletronicas.MoralCatolica(True, "Católica"))
        Assert.False(HelperMatriculasEletronicas.MoralOutraConfissao(True, "Católica"))
        Assert.True(HelperMatriculasEletronicas.MoralOutraConfissao(True, "Evangélica"))
        Assert.False(HelperMatriculasEletronicas.MoralCatolica(False, "Católica"))
        Assert.False(HelperMatriculasEletronicas.MoralOutraConfissao(True, ""))
    End Sub

    <Fact>
    Public Sub TheExcellenceAverageCountsOnlyTheMarksThatAreNumbers()
        ' "12" and "14,5", read with a comma as the decimal mark, average to 13.25. "Nível 3" and
        ' "" are skipped, and with no numbers the average is 0.
        Assert.Equal(13.25, EnsinoBasico.EstatisticaService.MediaNumerica({"12", "14,5", "Nível 3", ""}))
        Assert.Equal(0.0, EnsinoBasico.EstatisticaService.MediaNumerica({"Satisfaz"}))
    End Sub

    <Fact>
    Public Sub EachRenewalFormOfTheYearGetsTheNextSerialNumber()
        ' Successive calls on the same logger give 1 and then 2.
        Dim loger As New RenovacaoDeMatriculaLoger()
        Assert.Equal(1, loger.GetNextID())
        Assert.Equal(2, loger.GetNextID())
    End Sub

    <Fact>
    Public Sub TheImprovementRequestsAreTheSubjectsNamedAfterTheMark()
        ' The subjects after "Pedido de melhoria a:" are split at the commas, so "Física e Química
        ' A" stays whole, and each is marked as an improvement. Without that text the list is
        ' empty.
        Dim r = EnsinoBasico.RenovacaoServiceNew.DisciplinasMelhoria("Quer mudar de turno. Pedido de melhoria a: Matemática A, Física e Química A")
        Assert.Equal({"Matemática A", "Física e Química A"}, r.Select(Function(x) x.Disciplina).ToArray())
        Assert.All(r, Sub(x) Assert.True(x.melhoria))
        Assert.Empty(EnsinoBasico.RenovacaoServiceNew.DisciplinasMelhoria("Sem pedidos"))
    End Sub

    <Fact>
    Public Sub TheFramingListIsTheCoFinancingAndPrintsAsItsLegend()
        ' The list holds only co-financing, which converts to a legend with Id "1" and its
        ' description.
        Dim lista = EnumsIgefe.Enquadramento.Lista()
        Assert.Equal({EnumEnquadramento.CoFinanciamento}, lista.Select(Function(x) x.Id).ToArray())
        Dim legenda As Relatorios.Profissional.SubLegenda.Legenda = lista.First()
        Assert.Equal("1", legenda.Id)
        Assert.Equal("Co-financiamento", legenda.Descricao)
    End Sub

    <Fact>
    Public Sub WithoutTheConsentsSettingThereIsNoConsentToList()
        ' An empty settings list gives no consents.
        Assert.Empty(EnumsIgefe.Consentimento.Lista(New List(Of String)))
    End Sub

End Class
