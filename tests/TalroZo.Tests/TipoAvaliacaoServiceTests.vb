Imports TalroZo.Semestres

''' <summary>The grading scales seen on the 0-100 scale (Semestres.TipoAvaliacaoService).</summary>
Public Class TipoAvaliacaoServiceTests

    <Fact>
    Public Sub ANumericGradeCoversItsLevelsBandOrItsPointOnTheScale()
        ' Levels 1-5 by the official bands, the ones ExamesService.NivelDaPercentagem reads back.
        Assert.Equal(Tuple.Create(0.0, 19.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(1, "1", False))
        Assert.Equal(Tuple.Create(50.0, 69.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(1, "3", True))
        Assert.Equal(Tuple.Create(90.0, 100.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(1, "5", True))
        For Nivel = 1 To 5
            Dim Banda = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(1, CStr(Nivel), Nivel >= 3)
            Assert.Equal(Nivel, EnsinoBasico.ExamesService.NivelDaPercentagem(Banda.Item1))
            Assert.Equal(Nivel, EnsinoBasico.ExamesService.NivelDaPercentagem(Banda.Item2))
        Next
        ' Marks 0-20 (a comma or a point), percentages, and points 0-200 (beyond the scale taken to its end).
        Assert.Equal(Tuple.Create(72.5, 72.5), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(2, "14,5", True))
        Assert.Equal(Tuple.Create(63.0, 63.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(3, "63", True))
        Assert.Equal(Tuple.Create(100.0, 100.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(4, "250", True))
        ' No grade covers nothing.
        Assert.Equal(Tuple.Create(0.0, 0.0), TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(2, "--", False))
    End Sub

End Class
