Imports System.Data
Imports DW
Imports DW.Entities
Imports TalroZo.EnsinoBasico

Public Class EbTests

    ''' <summary>
    ''' Class 7 of year 12 has two subject-3 rows and one subject-4 row; class 8 of year 9 has one
    ''' subject-3 row. An empty string means no grade that term.
    ''' </summary>
    Private Shared Function DadosGrafico() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("FK_Ano", GetType(Integer))
        dt.Columns.Add("PK_Turma", GetType(Integer))
        dt.Columns.Add("FK_Disciplina", GetType(Integer))
        dt.Columns.Add("Nota1P", GetType(String))
        dt.Columns.Add("Nota2P", GetType(String))
        dt.Columns.Add("Nota3P", GetType(String))
        dt.Rows.Add(12, 7, 3, "3", "4", "")
        dt.Rows.Add(12, 7, 3, "2", "4", "")
        dt.Rows.Add(9, 8, 3, "5", "", "")
        dt.Rows.Add(12, 7, 4, "1", "", "")
        Return dt
    End Function

    <Fact>
    Public Sub TheChartDataGivesItsYearsInOrder()
        ' DaAnos gives the distinct FK_Ano values ascending: 9 comes before 12 even though 12
        ' appears first.
        Assert.Equal({9, 12}, New AnaliseService().DaAnos(DadosGrafico()).ToArray())
    End Sub

    <Fact>
    Public Sub AClassAnalysisGivesTheShareOfEachGradePerTerm()
        ' Class 7 gets one row per term, and the empty third term still gets its row. The term-1
        ' mean is (3 + 2 + 1) / 3 = 2.0.
        Dim t = New AnaliseService().DaDadosAnaliseDaTurmaEAno(7, DadosGrafico(), True)
        Assert.Equal({"1º P", "2º P", "3º P"}, t.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("P"))).ToArray())
        ' term 1: grades 3, 2 and 1, a third each; term 2: two 4s
        Assert.Equal(33, CInt(t.Rows(0)("1")))
        Assert.Equal(33, CInt(t.Rows(0)("3")))
        Assert.Equal(100, CInt(t.Rows(1)("4")))
        Assert.Equal(2.0, CDbl(t.Rows(0)("Media")))
    End Sub

    <Fact>
    Public Sub ASubjectAnalysisCarriesItsPositiveAndNegativeShares()
        ' Subject 3 in year 12, term 1: grades 3 and 2, one positive and one negative, so 50 each.
        ' The third entry, from the empty third term, has a mean of 0.
        Dim l = New AnaliseService().DaDadosAnaliseDaDisciplinaEAno(3, 12, DadosGrafico())
        Assert.Equal("P1", l(0).Designacao)
        Assert.Equal(50, l(0).MediaPositivas)
        Assert.Equal(50, l(0).MediaNegativas)
        ' the mean 2.5 rounds to even, as DTOAnalise rounds its shares
        Assert.Equal(2, l(0).MediaGlobal)
        Assert.Equal(0, l(2).MediaGlobal)
    End Sub

    <Fact>
    Public Sub AVocationalYearIsNamedOneToThreeOrTenToTwelve()
        ' With the flag True, 11 maps to 2º Ano; with it False, 2 maps to 11º Ano. A value outside
        ' either range comes back unchanged.
        Assert.Equal("2º Ano", Impressao.EB183.GetNomeAnoProfissional("11", True))
        Assert.Equal("11º Ano", Impressao.EB183.GetNomeAnoProfissional("2", False))
        Assert.Equal("x", Impressao.EB183.GetNomeAnoProfissional("x", True))
    End Sub

    <Fact>
    Public Sub APathYearKeepsItsNameElseTakesTheKeysName()
        ' A non-empty name wins. An empty one falls back to the key, so 11 gives 7º Ano with a
        ' capital A, and Nothing with key 0 gives an empty string.
        Assert.Equal("7º ano", ImpressoesService.GetNomeAno("7º ano", 11, ModalidadeDeEnsino.Regular))
        Assert.Equal("7º Ano", ImpressoesService.GetNomeAno("", 11, ModalidadeDeEnsino.Regular))
        Assert.Equal("", ImpressoesService.GetNomeAno(Nothing, 0, ModalidadeDeEnsino.Regular))
    End Sub

    <Fact>
    Public Sub AnExamMarkWithAPercentSignIsReadAsItsPercentage()
        ' The percent sign is dropped, and 57 falls in the level-3 band of NivelDaPercentagem.
        Assert.Equal(3, ExamesService.GetScoreByCallsAndDiscipline("57%", "", 4, 2019, 5, False))
    End Sub

    <Fact>
    Public Sub AParentsQualificationFallsInOneOfSixBands()
        ' Banda folds each HabEnum into one of six bands: no qualification joins the lowest band,
        ' and NR goes to Desconhecida.
        Assert.Equal(GraficosHabilitacoes.BandaHabilitacao.QuartoAno, GraficosHabilitacoes.Banda(HabEnum.SemHabilitacoes))
        Assert.Equal(GraficosHabilitacoes.BandaHabilitacao.NonoAno, GraficosHabilitacoes.Banda(HabEnum.Basico3Ciclo))
        Assert.Equal(GraficosHabilitacoes.BandaHabilitacao.Secundario, GraficosHabilitacoes.Banda(HabEnum.CET))
        Assert.Equal(GraficosHabilitacoes.BandaHabilitacao.EnsinoSuperior, GraficosHabilitacoes.Banda(HabEnum.Mestrado))
        Assert.Equal(GraficosHabilitacoes.BandaHabilitacao.Desconhecida, GraficosHabilitacoes.Banda(HabEnum.NR))
    End Sub

    ''' <summary>
    ''' Builds a student whose mother and father hold the given qualifications, with one subject
    ''' graded in the first term.
    ''' </summary>
    Private Shared Function Aluno(mae As HabEnum, pai As HabEnum, nota As String) As Student
        Dim s As New Student(1, "1", "Aluno", GenderEnum.MASCULINO, "", "", "", "", "", "", 0, 0, 0, "", Date.Today, "", "", 0, "", 0, "") With {
            .Mae = New Parent() With {.Habilitacao = mae}, .Pai = New Parent() With {.Habilitacao = pai}}
        Dim d As New MatriculaDisciplina("MAT", "MAT", RegistrationSituationEnum.Matriculado, "", Date.Today, 1, False, 1)
        d.SetRate(PeriodsEnum.P1, PeriodsOrgEnum.P1, nota, True, "")
        s.Disciplinas.Add(d)
        Return s
    End Function

    <Fact>
    Public Sub TheStudentsWithAGradeAreSharedByTheirParentsHigherBand()
        ' Three students have a 4, so the shares are taken over those three. The 2 is left out.
        ' Each counts once in the higher parent band, where Licenciatura outranks Basico2Ciclo,
        ' and NDA for both gives Desconhecida. That makes 1/3 = 33.33 per band.
        Dim alunos = {Aluno(HabEnum.Basico2Ciclo, HabEnum.Licenciatura, "4"), Aluno(HabEnum.NDA, HabEnum.NDA, "4"),
                      Aluno(HabEnum.Secundario, HabEnum.NDA, "4"), Aluno(HabEnum.Secundario, HabEnum.NDA, "2")}
        Dim p = GraficosHabilitacoes.Percentagens(alunos, PeriodsEnum.P1, {"4", "5"})
        Assert.Equal(33.33, p(GraficosHabilitacoes.BandaHabilitacao.EnsinoSuperior))
        Assert.Equal(33.33, p(GraficosHabilitacoes.BandaHabilitacao.Desconhecida))
        Assert.Equal(33.33, p(GraficosHabilitacoes.BandaHabilitacao.Secundario))
        Assert.Equal(0.0, p(GraficosHabilitacoes.BandaHabilitacao.SextoAno))
    End Sub

    <Fact>
    Public Sub AMegaParameterReadsAsACodeWhenItIsANumber()
        ' Codigo trims Parametro and parses it as an integer, giving 0 when the text is not a
        ' number.
        Assert.Equal(91, New InovarDal.IdentOrmModel.ParametroMega() With {.Parametro = " 91 "}.Codigo)
        Assert.Equal(0, New InovarDal.IdentOrmModel.ParametroMega() With {.Parametro = "A2"}.Codigo)
    End Sub

End Class
