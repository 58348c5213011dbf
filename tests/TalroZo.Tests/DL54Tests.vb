Imports InovarDal.QuestionariosCommonObjects
Imports TalroZo.DL54

Public Class DL54Tests

    <Fact>
    Public Sub TheDefaultPEIFormHasItsNineSectionsWithTheYesNoOnesAnsweredInFreeTextOnSim()
        Dim pei = DefaultQuestionarioPEI.GetQuestionario(2024)

        Assert.Equal("PEI", pei.Titulo)
        Assert.Equal(2024, pei.AnoLetivo)
        ' Sections are numbered 1 to 9 in order. The first has six questions, and each carries its
        ' section's name.
        Assert.Equal(Enumerable.Range(1, 9).ToArray(), pei.Seccoes.Select(Function(s) s.Ordem).ToArray())
        Assert.Equal(6, pei.Seccoes(0).Perguntas.Count)
        Assert.All(pei.Seccoes(0).Perguntas, Sub(p) Assert.Equal(pei.Seccoes(0).Nome, p.Seccao))

        ' Section 5 (index 4) holds a single Yes/No question, and its Sim option accepts free
        ' text.
        Dim simNao = pei.Seccoes(4).Perguntas.Single()
        Assert.Equal(QTipoDeResposta.Radio_SimNao_Outros, simNao.TipoDeResposta)
        Assert.Equal({"Sim", "Não"}, simNao.OpcoesDeResposta.Select(Function(o) o.Valor).ToArray())
        Assert.True(simNao.OpcoesDeResposta(0).AceitaTextoLivre)
        ' The transition plan section (6) is answered by the process itself.
        Assert.True(pei.Seccoes(5).IsReadonly)
        Assert.False(pei.Seccoes(4).IsReadonly)
    End Sub

    <Fact>
    Public Sub TheRTPMonitoringQuestionIsLabelledWithItsOwnSection()
        ' The RTP section is found by Ordem 14, not by position. Single fails if that order is
        ' missing or repeated.
        Dim seccao = DefaultQuestionarioRTP.GetQuestionario(2024).Seccoes.Single(Function(s) s.Ordem = 14)

        Assert.All(seccao.Perguntas, Sub(p) Assert.Equal(seccao.Nome, p.Seccao))
    End Sub

End Class
