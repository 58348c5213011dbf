Imports InovarDal.QuestionariosCommonObjects
Imports TalroZo.CEdu

Public Class CEduTests

    <Fact>
    Public Sub ARecordFromTheDefaultFormStartsAtTheFirstActiveStage()
        Dim formulario = CEdu_QuestionarioService.GetQuestionarioDefault()
        Dim registo As New CEdu_Registo(formulario, 2024)

        ' The default form yields seven sections ordered 1 to 7, and the first is linked to the
        ' form's first questionnaire.
        Assert.Equal({1, 2, 3, 4, 5, 6, 7}, registo.Seccoes.Select(Function(s) s.Ordem).ToArray())
        Assert.Equal(formulario.Questionarios(0).ID, registo.Seccoes(0).IDQuestionario)
        ' The first two stages are active; the later ones start as submitted, so they are passed over.
        Assert.Equal({CEdu_Registo_Seccao_Estado.Ativo, CEdu_Registo_Seccao_Estado.Ativo},
                     registo.Seccoes.Take(2).Select(Function(s) s.Estado).ToArray())
        Assert.All(registo.Seccoes.Skip(2), Sub(s) Assert.Equal(CEdu_Registo_Seccao_Estado.Submetido, s.Estado))
        Assert.True(registo.IsNew())

        ' UpdateOrdemAtual picks the lowest-order section that is still active.
        registo.UpdateOrdemAtual()
        Assert.Equal(1, registo.OrdemSeccaoAtual)
        Assert.Equal("Motivo", registo.SeccaoAtual)

        registo.Seccoes(0).Estado = CEdu_Registo_Seccao_Estado.Submetido
        ' Once section 1 is submitted, the current section moves to order 2.
        registo.UpdateOrdemAtual()
        Assert.Equal("Diagnóstico", registo.SeccaoAtual)
    End Sub

    <Fact>
    Public Sub EveryQuestionOfAStageOfTheDefaultFormHasItsOwnID()
        For Each questionario In CEdu_QuestionarioService.GetQuestionarioDefault().Questionarios
            Dim ids = questionario.GetPerguntas().Select(Function(p) p.ID).ToList()
            ' IDs only need to be unique within each stage, not across stages.
            Assert.Equal(ids.Count, ids.Distinct().Count())
        Next
    End Sub

    <Fact>
    Public Sub ClassLeaderRolesHoldOnePersonAndOthersAddUp()
        ' An empty form is enough here, because only the participants are used.
        Dim registo As New CEdu_Registo(New CEdu_Formulario(), 2024)

        registo.SetInterveniente(QTipoUtilizador.DiretorTurma, 1, "Ana")
        registo.SetInterveniente(QTipoUtilizador.DiretorTurma, 2, "Rui")
        registo.SetInterveniente(QTipoUtilizador.Acompanhante, 3, "Eva")
        registo.SetInterveniente(QTipoUtilizador.Acompanhante, 4, "Rita")

        ' Setting DiretorTurma again replaces the earlier person, while Acompanhante entries
        ' accumulate and are joined with the given separator in insertion order.
        Assert.Equal("Rui", registo.GetNomeInterveniente(QTipoUtilizador.DiretorTurma))
        Assert.Equal("Eva, Rita", registo.GetNomesIntervenientes(QTipoUtilizador.Acompanhante, ", "))
        ' The class-leader role cannot be removed, but accompanying persons can.
        Assert.False(registo.CanRemoveInterveniente(QTipoUtilizador.DiretorTurma))
        Assert.True(registo.CanRemoveInterveniente(QTipoUtilizador.Acompanhante))
    End Sub

    <Fact>
    Public Sub ASectionKeepsItsAnswersByQuestionButNotTheTeamEditingOnes()
        Dim seccao As New CEdu_Registo_Seccao(1, "Motivo")
        Dim orientador As New QUtilizador(7, "Orientador")

        seccao.Apply("p1", "Pergunta", New List(Of QResposta) From {New QResposta With {.ID = "1", .ValorText = "Sim"}}, orientador)
        seccao.Apply(PerguntaEditarEquipaGestao.ID, "", New List(Of QResposta) From {New QResposta With {.ID = "1", .ValorText = "Ana"}}, orientador)

        ' Answers to PerguntaEditarEquipaGestao are left out of Respostas, while ordinary answers
        ' are kept under their question ID.
        Assert.Equal({"p1"}, seccao.Respostas.Keys.ToArray())
        Assert.Equal("Sim", seccao.Respostas("p1").Single().ValorText)
    End Sub

End Class
