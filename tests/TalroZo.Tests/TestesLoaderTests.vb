Imports TalroZo.GLOBAL_.Profissional

Public Class TestesLoaderTests

    <Fact>
    Public Sub TheInstrumentKindsKeepTheIdsOfTipoAvaliacaoInstrumentos()
        Assert.Equal(TipoAvaliacaoInstrumentos.Classificacao.ID, CInt(TipoDeInstrumentoDeAvaliacao.Valores))
        Assert.Equal(TipoAvaliacaoInstrumentos.Percentagem.ID, CInt(TipoDeInstrumentoDeAvaliacao.PorCento))
        Assert.Equal(TipoAvaliacaoInstrumentos.Pontos.ID, CInt(TipoDeInstrumentoDeAvaliacao.Pontos))
        Assert.Equal(TipoAvaliacaoInstrumentos.Mencao.ID, CInt(TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A5))
        Assert.Equal(TipoAvaliacaoInstrumentos.Qualitativa.ID, CInt(TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A3))
    End Sub

    <Fact>
    Public Sub NoModuleIdsGiveNoModules()
        Assert.Empty(ProfissionalModulosService.GetModulos(New List(Of Integer)))
        Assert.Empty(ProfissionalModulosService.GetModulos({0, 0}))
    End Sub

    <Fact>
    Public Sub NoClassOrStudentGivesNoEnrolmentSituations()
        Assert.Empty(ProfissionalSituacaoDaMatricula.LoadFrom(0, 5))
        Assert.Empty(ProfissionalSituacaoDaMatricula.LoadFrom(7, 0))
    End Sub

    <Fact>
    Public Sub NoModuleGivesNoModuleGrades()
        Assert.Empty(New ProfissionalAvaliacoesService().LoadNotasPorModulosSybenia(0, 7, 3, 1))
    End Sub

End Class
