Imports ServiceStack
Imports TalroZo.Semestres

Public Class SemestresTests

    <Fact>
    Public Sub AnAssessmentKeyedByADisciplineGivesItsGroupAndTypeBack()
        ' The discipline key is the JSON of a DTODisciplina. Avaliacao reads its group and type
        ' back out of that JSON.
        Dim chave = New DTODisciplina(12, 1, 7).ToJson()
        Dim avaliacao As New MilaLia.Avaliacoes.V3.Avaliacao With {.Disciplina = chave}

        Assert.Equal(1, avaliacao.Grupo)
        Assert.Equal(7, avaliacao.Tipo)
        Dim lida = chave.FromJson(Of DTODisciplina)()
        Assert.True(lida.IsEqual(12, 1, 7))
        ' With two arguments IsEqual ignores the type, but a different group still fails.
        Assert.True(lida.IsEqual(12, 1))
        Assert.False(lida.IsEqual(12, 2))
    End Sub

    ''' <summary>
    ''' Wraps the given AvaliacaoPauta rows in the helper that the grading-sheet tests query.
    ''' </summary>
    Private Shared Function NovaPauta(ParamArray avaliacoes As ImpressoesService.AvaliacaoPauta()) As ImpressoesPautasAvaliacaoHelper
        Return New ImpressoesPautasAvaliacaoHelper(avaliacoes)
    End Function

    <Fact>
    Public Sub AGradingSheetPrintsAStudentsGradeAndItsLegend()
        Dim pauta = NovaPauta(New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 168, .FK_TipoDisciplina = 2, .ValorNota = "B", .DescricaoNota = "Bom", .PostivaNota = True, .OrdemNotas = 3})
        ' cf starts as the "--" placeholder and positiva as -1. Update_CF_Positiva overwrites them
        ' by reference only when it finds an entry.
        Dim cf = "--", positiva = -1
        Dim notas As New Dictionary(Of String, Integer), alineas As New List(Of String)

        ' Looks up enrolment 5, subject 168, group 0 and type 2. A letter grade marked positive
        ' sets positiva to 1 and adds its "value » description" legend, with OrdemNotas as its
        ' sort order.
        pauta.Update_CF_Positiva(5, 168, 0, 2, cf, positiva, notas, alineas)

        Assert.Equal("B", cf)
        Assert.Equal(1, positiva)
        Assert.Equal(3, notas("B » Bom"))
        Assert.Empty(alineas)
    End Sub

    <Fact>
    Public Sub AnAlineaStandsForAMissingGradeAndNoEntryKeepsThePlaceholder()
        Dim pauta = NovaPauta(New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 168, .Fk_Alinea = 9, .ValorAlinea = "d)", .DescricaoAlinea = "Dispensa"},
                          New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 379, .ValorNota = "2", .PostivaNota = False})
        Dim notas As New Dictionary(Of String, Integer), alineas As New List(Of String)

        Dim cf = "--", positiva = -1
        ' This entry has an alinea and no grade, so the alinea's value is printed, positiva stays
        ' -1, and the alinea's legend goes into alineas.
        pauta.Update_CF_Positiva(5, 168, 0, 0, cf, positiva, notas, alineas)
        Assert.Equal("d)", cf)
        Assert.Equal(-1, positiva)
        Assert.Equal({"d) » Dispensa"}, alineas)

        ' A numeric grade gives no legend; a negative one sets 0.
        pauta.Update_CF_Positiva(5, 379, 0, 0, cf, positiva, notas, alineas)
        Assert.Equal("2", cf)
        Assert.Equal(0, positiva)
        Assert.Empty(notas)

        cf = "--" : positiva = -1
        ' Enrolment 6 has no entry, so both outputs keep the values they came in with.
        pauta.Update_CF_Positiva(6, 168, 0, 0, cf, positiva, notas, alineas)
        Assert.Equal("--", cf)
        Assert.Equal(-1, positiva)
    End Sub

    <Fact>
    Public Sub ASubjectTypeNarrowsTheEntriesAndTypeZeroTakesThemAll()
        Dim pauta = NovaPauta(New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 168, .Fk_GrupoOpcaoDisciplinar = 1, .FK_TipoDisciplina = 2, .ValorNota = "14"},
                          New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 168, .Fk_GrupoOpcaoDisciplinar = 1, .FK_TipoDisciplina = 3, .ValorNota = "12"})

        ' Type 0 returns both the type-2 and type-3 entries and type 3 only the second. Group 2
        ' matches nothing, so GetAval gives Nothing.
        Assert.Equal(2, pauta.GetAvals(5, 168, 1, 0).Count)
        Assert.Equal("12", pauta.GetAval(5, 168, 1, 3).ValorNota)
        Assert.Null(pauta.GetAval(5, 168, 2, 0))
    End Sub

    <Fact>
    Public Sub TheLegendsGoOnEveryRowByTheGradesOrderWithoutRepeats()
        Dim dt As New DataTable()
        dt.Columns.Add("LegendaNotas") : dt.Columns.Add("Alineas")
        dt.Rows.Add("", "") : dt.Rows.Add("", "")

        ' Legends are sorted by their integer, so NF with 999 comes last. The repeated alinea is
        ' kept once, and both texts, joined by "; ", are written into every row.
        ImpressoesPautasAvaliacaoHelper.SetLegendas(dt, New Dictionary(Of String, Integer) From {{"NF » Não Frequenta", 999}, {"MB » Muito Bom", 1}, {"B » Bom", 2}},
                                                    New List(Of String) From {"d) » Dispensa", "d) » Dispensa"})

        Assert.All(dt.Rows.Cast(Of DataRow), Sub(r)
                                                  Assert.Equal("MB » Muito Bom; B » Bom; NF » Não Frequenta", r("LegendaNotas"))
                                                  Assert.Equal("d) » Dispensa", r("Alineas"))
                                              End Sub)
    End Sub

    <Fact>
    Public Sub AGradesOrderIsThatOfItsDescriptionElseTheFirstOfItsValue()
        Dim escala = {Tuple.Create("Suficiente", 3), Tuple.Create("Satisfaz", 4)}

        ' The description is matched without regard to case or surrounding spaces. Unmatched text
        ' falls back to the first entry's order, 3, and an empty scale gives 0.
        Assert.Equal(4, EnsinoBasico.AvaliacaoService.EscolheOrdem(escala, " satisfaz "))
        Assert.Equal(3, EnsinoBasico.AvaliacaoService.EscolheOrdem(escala, "Outra"))
        Assert.Equal(0, EnsinoBasico.AvaliacaoService.EscolheOrdem({}, "Satisfaz"))
    End Sub

    <Fact>
    Public Sub WithSeparateAlineasTheAlineaGetsItsOwnColumnAndInternalGradesReplaceTheGrade()
        Dim pauta = NovaPauta(New ImpressoesService.AvaliacaoPauta With {.Fk_Matricula = 5, .Fk_Disciplina = 168, .ValorNota = "3", .NotaInterna = "3,4", .PostivaNota = True,
                                                                        .Fk_Alinea = 9, .ValorAlinea = "d)", .DescricaoAlinea = "Dispensa"})
        Dim notas As New Dictionary(Of String, Integer), alineas As New List(Of String)
        Dim cf = "--", positiva = -1, alinea = "--"

        ' With both flags True, the internal grade "3,4" replaces the grade "3" in cf, and the
        ' alinea is written to its own output with its legend added to alineas.
        pauta.Update_CF_Positiva_NotasInternas(True, True, 5, 168, 0, 0, cf, positiva, alinea, notas, alineas)

        Assert.Equal("3,4", cf)
        Assert.Equal("d)", alinea)
        Assert.Equal({"d) » Dispensa"}, alineas)
    End Sub

    <Fact>
    Public Sub AStudentsAbsencesSplitIntoUnjustifiedJustifiedAndTotal()
        Dim dt As New DataTable()
        For Each c In {"Fk_Matricula", "Fk_Disciplina", "Fk_GrupoOpcaoDisciplinar", "Fk_TipoFalta", "Faltas"}
            dt.Columns.Add(c, GetType(Integer))
        Next
        ' Columns are enrolment, subject, group, absence type and count.
        dt.Rows.Add(5, 168, 0, 1, 2)
        dt.Rows.Add(5, 168, 0, 3, 1)
        dt.Rows.Add(5, 168, 0, 4, 4)
        dt.Rows.Add(5, 168, 0, 2, 7) ' material: not counted
        dt.Rows.Add(5, 379, 0, 1, 9) ' another subject
        Dim fi = 0, fj = 0, ft = 0

        ' Types 1 and 3 add to unjustified (2 + 1 = 3), type 4 to justified (4), and the total is
        ' their sum, 7. Type 2 and the other subject are left out.
        ImpressoesPautasAvaliacaoHelper.UpdateFaltas_EB031(fi, fj, ft, True, dt, 5, 168, 0)

        Assert.Equal({3, 4, 7}, {fi, fj, ft})
    End Sub

    Private Shared Function Periodo(id As Integer, inicio As Date, fim As Date, Optional intercalar As Boolean = False) As InovarDal.IdentOrmModel.OrganizacaoPeriodo
        Return New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Id = id, .Inicio = inicio, .Fim = fim, .Intercalar = intercalar}
    End Function

    <Fact>
    Public Sub TheActiveMomentRunsToTheDayBeforeTheNextMainPeriodNotAnIntercalarOne()
        Dim primeiro = Periodo(1, #9/16/2024#, #1/31/2025#)
        ' Period 7 is intercalar and falls inside period 1. The range ends the day before period
        ' 2, the next main period, starts.
        Dim periodos = New List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo) From {primeiro, Periodo(7, #11/4/2024#, #11/8/2024#, True), Periodo(2, #2/3/2025#, #6/20/2025#)}

        Dim r = MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(primeiro, periodos)

        Assert.Equal(#9/16/2024#, r.Item1)
        Assert.Equal(#2/2/2025#, r.Item2)
    End Sub

    <Fact>
    Public Sub ALastPeriodThatIsNotListedLeavesTheRangeWithoutAnEnd()
        Dim periodos = {Periodo(1, #9/16/2024#, #1/31/2025#), Periodo(2, #2/3/2025#, #6/20/2025#)}

        ' Asks for periods 1 to 99, and 99 is not in the list, so the end stays Date.MinValue
        ' while the start is period 1's start.
        Dim r = MomentosDeAvaliacaoHelper.GetDatasMinMax(periodos, 1, 99)

        Assert.Equal(#9/16/2024#, r.Item1)
        Assert.Equal(Date.MinValue, r.Item2)
    End Sub

End Class
