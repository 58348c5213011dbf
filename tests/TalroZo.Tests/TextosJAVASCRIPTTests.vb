''' <summary>The worker's Social Security rates (TextosJAVASCRIPT) and how the files write a rate.</summary>
Public Class TextosJAVASCRIPTTests

    <Fact>
    Public Sub WorkersPayElevenPerCentToSocialSecurityAndCgaSubscribersNone()
        Assert.Equal(0.11, TextosJAVASCRIPT.PercSegurancaSocialRegimeGeralTrabalhadores)
        Assert.Equal(0.11, TextosJAVASCRIPT.PercSegurancaSocialEstado)
        Assert.Equal(0.0, TextosJAVASCRIPT.PercSegurancaSocialCGA)
        Assert.Equal("11", TextosJAVASCRIPT.PercSegurancaSocialRegimeGeralTrabalhadores.DoubleParaPercentString())
        Assert.Equal("0", TextosJAVASCRIPT.PercSegurancaSocialCGA.DoubleParaPercentString())
    End Sub

End Class
