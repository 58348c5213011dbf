''' <summary>
''' Pins how SIOEService and SIOEFichaValidador turn a worker's raw data into the coded form SIOE
''' receives, and what the validation reports about it. ConverteEValida takes a list of DadosSIOE, a
''' year and a month, and returns one result per entry, holding the coded Ficha and its list of
''' Erros. The tests fill one DadosSIOE and read the single result back. The helpers are checked on
''' their own: the tax number's format, the specialised-technician rule, the month's paid hours and
''' how a grant line is typed.
''' </summary>
Public Class SIOEServiceTests

    <Fact>
    Public Sub TheWorkersTaxNumberIsSentAsSIOEReceivesIt()
        ' Spaces around the number are trimmed, and a number made of digits alone goes out bare
        ' whatever the country.
        Assert.Equal("123456789", SIOEService.GetNIF(" 123456789 ", "ES"))
        Assert.Equal("123456789", SIOEService.GetNIF("123456789", "PT"))
        ' A Spanish number that begins with a letter gets the country code put before it, and the
        ' country is matched without regard to case.
        Assert.Equal("ESX1234567L", SIOEService.GetNIF("X1234567L", "es"))
        ' An empty country leaves the number as it came.
        Assert.Equal("1234", SIOEService.GetNIF("1234", ""))
        ' A Nothing number gives empty text rather than an exception.
        Assert.Equal("", SIOEService.GetNIF(Nothing, "FR"))
    End Sub

    <Fact>
    Public Sub OnlyTeachingStaffOfGroup997AreSpecialisedTechnicians()
        ' The group code is trimmed before it is compared, and the first flag must also be True.
        Assert.True(SIOEService.IsTecnicoEspecializado(True, "997 ", 0))
        Assert.False(SIOEService.IsTecnicoEspecializado(False, "997", 0))
        Assert.False(SIOEService.IsTecnicoEspecializado(True, "300", 0))
        ' A Nothing group is simply no match.
        Assert.False(SIOEService.IsTecnicoEspecializado(True, Nothing, 0))
    End Sub

    <Fact>
    Public Sub AFichaIsCodedFromTheSIOEReferenceTablesAndThenValidated()
        Dim d As New DadosSIOE
        d.Trabalhador.Dados.Nacionalidade = New SIOEService.Nacionalidade With {.Sigla = "PT"}
        ' Only the nationality and the origin situation are filled, so the validation is expected
        ' to report what that situation requires.
        d.EntidadeOrigem.SituacaoOrigem.SituacaoProfissao = "Trabalhador por Conta de Outrem"

        Dim f = SIOEFichaValidador.ConverteEValida({d}.ToList(), 2025, 3).Single()

        ' The text label of the professional situation is coded to the reference table's code "1".
        Assert.Equal("1", f.Ficha.EntidadeOrigem.SituacaoEntidadeOrigem.SituacaoProfissao)
        Assert.Contains("Tipo de contrato na origem: obrigatório para trabalhador por conta de outrem", f.Erros)
        ' PT is found in Tab. 04, so there is no unknown-nationality error, but Portuguese
        ' nationality without a CC document is still flagged.
        Assert.DoesNotContain("Nacionalidade: 'PT' não existe na Tab. 04", f.Erros)
        Assert.Contains("Nacionalidade portuguesa obriga a documento CC", f.Erros)
    End Sub

    <Fact>
    Public Sub OvertimePayIsReadWithItsDecimalMarkUnderACommaCulture()
        ' The thread's culture is replaced by a copy of the invariant culture with a comma for
        ' decimals and a dot for grouping, and the Finally block puts the old one back so later
        ' tests on this thread are unaffected.
        Dim antes = Threading.Thread.CurrentThread.CurrentCulture
        Dim c = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        c.NumberFormat.NumberDecimalSeparator = ","
        c.NumberFormat.NumberGroupSeparator = "."
        c.NumberFormat.CurrencyDecimalSeparator = ","
        c.NumberFormat.CurrencyGroupSeparator = "."
        Try
            Threading.Thread.CurrentThread.CurrentCulture = c
            Dim d As New DadosSIOE
            d.Trabalhador.Dados.Nacionalidade = New SIOEService.Nacionalidade With {.Sigla = "PT"}
            ' The pay is text with a dot for decimals. A culture-aware parse could take that dot
            ' for a group separator, so getting 12.5 back shows the converter does not read it by
            ' the current culture.
            d.RemuneracoesHoras.TrabalhoSuplementar.RemuneracaoReferenteHorasSuplementares = "12.5"
            Dim f = SIOEFichaValidador.ConverteEValida({d}.ToList(), 2025, 3).Single()
            Assert.Equal(12.5D, f.Ficha.Remuneracoes.RemuneracaoMesReferencia.RemuneracaoHorasSuplementares.Value)

            ' The helper formats 1234.5 while the comma culture is active, so this checks that
            ' what the helper writes, the converter reads back as the same amount.
            d.RemuneracoesHoras.TrabalhoSuplementar.RemuneracaoReferenteHorasSuplementares = New SIOEService.TrabalhoSuplementarHelper With {.RemuneracoesHorasExtraordinarias = 1234.5}.GetRemuneracoesHorasExtraordinarias()
            f = SIOEFichaValidador.ConverteEValida({d}.ToList(), 2025, 3).Single()
            Assert.Equal(1234.5D, f.Ficha.Remuneracoes.RemuneracaoMesReferencia.RemuneracaoHorasSuplementares.Value)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = antes
        End Try
    End Sub

    <Fact>
    Public Sub PaidHoursWithNoDuePayCountTheFullMonth()
        Dim h As New SIOEService.AlteracaoEntidadeOrigemHelper
        ' With these hours and zero due pay the whole month is returned, 210.0, as text formatted
        ' "0.0" in the current culture.
        Assert.Equal(210.0.ToString("0.0"), h.GetNumeroHorasNormaisRemuneradas(35, 35, 0, 500))
    End Sub

    <Fact>
    Public Sub AnInternsGrantIsReportedAsAnotherAllowance()
        Dim s As New SIOEService.SuplementosOutrosAbonosHelper
        ' Exactly one line results, and its type must be "Outros".
        s.AddSuplementoOutrosAbonos(0, "123456789", "PT", "040802 A0F0", 100)
        Assert.Equal("Outros", s.Linhas.Single().TipoSuplementoAbono)
    End Sub

End Class
