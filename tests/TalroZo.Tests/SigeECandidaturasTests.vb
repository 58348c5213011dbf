Imports TalroZo.Candidaturas
Imports TalroZo.SIGE3WebServiceConn

Public Class SigeECandidaturasTests

    <Fact>
    Public Sub TheSigeClientGoesToTheSchoolsUrlAndWithoutItsTokenIsBuiltAgainEachTime()
        Dim conn As New Sige3Connection()
        ' A blank URL gives Nothing instead of a client.
        Assert.Null(conn.OpenConnection("  "))

        Dim ws = conn.OpenConnection("http://sige.escola.test/SIGE3WebService.asmx")
        ' The client's endpoint is the URL exactly as passed in.
        Assert.Equal("http://sige.escola.test/SIGE3WebService.asmx", ws.Endpoint.Address.Uri.ToString())
        ' The token header cannot be made here, so the fallback client replaces the cached one on every call.
        Dim outro = conn.OpenConnection("http://outra.escola.test/SIGE3WebService.asmx")
        Assert.NotSame(ws, outro)
        Assert.Equal("http://outra.escola.test/SIGE3WebService.asmx", outro.Endpoint.Address.Uri.ToString())
        conn.CloseConnection()
    End Sub

    <Fact>
    Public Sub ThePupilsFormAsksSexAfterTheNameAndTheDocumentsValidityAfterTheDocument()
        Dim perguntas = PerguntasBuilder.GetPerguntasCandidato()
        ' Only the UIDs are compared, in the order the questions come.
        Dim uids = perguntas.Select(Function(p) p.UID).ToList()

        ' Name comes first and sex second, and the validity question sits right after the identity
        ' document.
        Assert.Equal({PerguntasBuilder.PerguntasCandidato.Nome, PerguntasBuilder.PerguntasCandidato.Sexo}, uids.Take(2))
        Assert.Equal(PerguntasBuilder.PerguntasCandidato.ValidadeDocIdent, uids(uids.IndexOf(PerguntasBuilder.PerguntasCandidato.DocIdent) + 1))
        Assert.DoesNotContain(perguntas, Function(p) String.IsNullOrWhiteSpace(p.UID))
        ' Ordem runs from 1 to the count with no gaps, every question is in the Candidato section,
        ' and the sex question offers exactly Feminino and Masculino.
        Assert.Equal(Enumerable.Range(1, perguntas.Count), perguntas.Select(Function(p) p.Ordem))
        Assert.All(perguntas, Sub(p) Assert.Equal("Candidato", p.Seccao))
        Assert.Equal({"Feminino", "Masculino"}, perguntas(1).Opcoes)
    End Sub

    <Fact>
    Public Sub TheGuardiansFormHasNoResidenceQuestionAfterThePupilsFormWasBuilt()
        ' Building the pupil's form first checks that the guardian's form, built afterwards, still
        ' has no residence question.
        PerguntasBuilder.GetPerguntasCandidato()
        Dim perguntas = PerguntasBuilder.GetPerguntasEE()

        Assert.DoesNotContain(perguntas, Function(p) p.UID = PerguntasBuilder.PerguntasCandidato.ResidenciaFreguesia)
    End Sub

    <Fact>
    Public Sub AStudentsSaseTierGoesToTheSavedSigeTierThenToTheSigeTierOfThatLetterElseToTheNormalOne()
        Dim sige As New List(Of BriteRix.Sige3ws36.WSEscalao)
        For Each e In {(7L, "Escalão A"), (8L, "Escalão B"), (9L, "Normal"), (10L, "Ordinário")}
            sige.Add(New BriteRix.Sige3ws36.WSEscalao With {.ID = e.Item1, .Nome = e.Item2})
        Next
        ' The school's configuration names Ordinário, ID 10, as its normal tier, and holds one
        ' saved equivalence that maps NEEA to SIGE tier 8.
        Dim equiv As New BriteRix.DALDTOs.DTOConfigEscalaoSIGE3(1, 10, "Ordinário", 0, "", 0, "",
            New List(Of BriteRix.DALDTOs.DTOEquivaEscalaoSIGE3) From {New BriteRix.DALDTOs.DTOEquivaEscalaoSIGE3(1, 8, "Escalão B", "NEEA")})

        Assert.Equal(8L, GLOBAL_.Sige3_UserHelper.DaEscalaoSige("NEEA", equiv, sige).ID)
        ' "a" has no saved equivalence, so the SIGE tier of that letter, Escalão A with ID 7, is
        ' chosen, whatever the case of the letter.
        Assert.Equal(7L, GLOBAL_.Sige3_UserHelper.DaEscalaoSige("a", equiv, sige).ID)
        ' Any other tier is the school's normal one, not the first tier called normal.
        Assert.Equal(10L, GLOBAL_.Sige3_UserHelper.DaEscalaoSige("I", equiv, sige).ID)
        ' The class name is the prefix, a space, and then the class.
        Assert.Equal("ESX 7A", GLOBAL_.Sige3_UserHelper.BuildNomeTurma("7A", "ESX"))
    End Sub

End Class
