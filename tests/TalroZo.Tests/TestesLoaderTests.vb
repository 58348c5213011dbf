''' <summary>The consultation tests loader's instrument kinds (TipoDeInstrumentoDeAvaliacao).</summary>
Public Class TestesLoaderTests

    <Fact>
    Public Sub TheInstrumentKindsKeepTheIdsOfTipoAvaliacaoInstrumentos()
        ' Each member of the loader's enum must equal the ID of its TipoAvaliacaoInstrumentos
        ' counterpart, so a cast between them keeps its meaning; the A5 qualitative kind pairs
        ' with Mencao and the A3 kind with Qualitativa.
        Assert.Equal(TipoAvaliacaoInstrumentos.Classificacao.ID, CInt(TipoDeInstrumentoDeAvaliacao.Valores))
        Assert.Equal(TipoAvaliacaoInstrumentos.Percentagem.ID, CInt(TipoDeInstrumentoDeAvaliacao.PorCento))
        Assert.Equal(TipoAvaliacaoInstrumentos.Pontos.ID, CInt(TipoDeInstrumentoDeAvaliacao.Pontos))
        Assert.Equal(TipoAvaliacaoInstrumentos.Mencao.ID, CInt(TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A5))
        Assert.Equal(TipoAvaliacaoInstrumentos.Qualitativa.ID, CInt(TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A3))
    End Sub

End Class
