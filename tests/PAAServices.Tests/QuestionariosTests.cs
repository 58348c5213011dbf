/*
 * Checks the default questionnaires and the tree logic that orders, nests and filters questions.
 * The default proposal and self-evaluation sets come from ConfigInovar. The hand-built Tree
 * fixture tests ordering, depth, sub-question listing and base-question selection. Each test
 * builds its own fresh fixture.
 */
using System.Collections.Generic;
using System.Linq;
using PAAServices.Questionarios;
using Xunit;

namespace PAAServices.Tests
{
    public class QuestionariosTests
    {
        [Fact]
        public void DefaultProposalIsShownInOrderWithoutItsInactiveQuestion()
        {
            var proposta = new Questionario { ID = Proposta.ID, Perguntas = Proposta.ConfigInovar() };

            var ids = proposta.GetPerguntasOrdenadas().Select(x => x.ID).ToList();

            Assert.Equal(20, ids.Count);
            Assert.DoesNotContain(Proposta.Equipas, ids);
            // Skip(7).Take(3) checks the eighth to tenth positions, so Mes, Datas and Orcamento
            // must sit together there.
            Assert.Equal(new[] { Proposta.Mes, Proposta.Datas, Proposta.Orcamento }, ids.Skip(7).Take(3));
            Assert.Equal(Proposta.PublicoAlvoUtilizadores, ids.Last());
            Assert.All(proposta.Perguntas, x => Assert.False(x.PodeSerApagado));
        }

        [Fact]
        public void SelfEvaluationQuestionsPointAtTheProposalOnesExceptTheCountOfParticipants()
        {
            var perguntas = AutoAvaliacao.ConfigInovar().ToDictionary(x => x.ID);

            Assert.Equal(Proposta.Calendarizacao, perguntas[AutoAvaliacao.CalendarizacaoDaAtividade].IDAssociacao);
            Assert.Equal(Proposta.Turmas, perguntas[AutoAvaliacao.Turmas].IDAssociacao);
            // An empty IDAssociacao means the count of participants is tied to no proposal
            // question.
            Assert.Equal("", perguntas[AutoAvaliacao.NumParticipantes].IDAssociacao);
            Assert.Equal(new[] { "1", "2", "3", "4", "5" }, perguntas[AutoAvaliacao.Grau].OpcoesDeResposta.Select(x => x.ID));
        }

        [Fact]
        public void EachCallBuildsItsOwnDefaults()
        {
            // Changing one returned list must not show up in the next call, so ConfigInovar has to
            // build new Pergunta objects each time.
            Proposta.ConfigInovar().ForEach(x => x.Texto = "mudado");

            Assert.DoesNotContain(Proposta.ConfigInovar(), x => x.Texto == "mudado");
        }

        /// <summary>
        /// A is an active root, B and C link to A, D links to C, and E is inactive with no link;
        /// the list is out of order on purpose.
        /// </summary>
        private static Questionario Tree() => new Questionario
        {
            Perguntas = new List<Pergunta>
            {
                new Pergunta { ID = "B", Ordem = 2, IDLigacaoPergunta = "A" },
                new Pergunta { ID = "A", Ordem = 1, Ativo = true },
                new Pergunta { ID = "C", Ordem = 1, IDLigacaoPergunta = "A", LigacaoRepostaPergunta = "sim" },
                new Pergunta { ID = "D", Ordem = 1, IDLigacaoPergunta = "C" },
                new Pergunta { ID = "E", Ordem = 0, Ativo = false },
            }
        };

        [Fact]
        public void SubQuestionsFollowTheirParentSortedByOrdemWhateverTheirState()
        {
            var q = Tree();

            // Under A, C (Ordem 1) comes before B (Ordem 2), D follows its parent C at once, and E
            // does not appear.
            Assert.Equal(new[] { "A", "C", "D", "B" }, q.GetPerguntasOrdenadas().Select(x => x.ID));
            // Depth counts from the root: A is 1, C is 2, D is 3.
            Assert.Equal(3, q.Profundidade(q.Perguntas.Single(x => x.ID == "D")));
        }

        [Fact]
        public void AnalysisListsEachSubQuestionDepthFirstAfterItsParent()
        {
            var q = Tree();

            // Depth-first: C, then its child D, then A's next child B.
            Assert.Equal(new[] { "C", "D", "B" }, AnalysisHelper.GetSubs("A", q.Perguntas).Select(x => x.ID));
            // Nothing links to E, so it has no sub-questions.
            Assert.Empty(AnalysisHelper.GetSubs("E", q.Perguntas));
        }

        [Fact]
        public void BaseQuestionsAreTheActiveOnesWithoutLinks()
        {
            var q = Tree();

            // E is dropped as inactive and B, C and D for having a link, which leaves only A.
            Assert.Equal(new[] { "A" }, q.GetPerguntasBase().Select(x => x.ID));
            // B also links to A but carries no answer value, so only C matches the answer "sim".
            Assert.Equal(new[] { "C" }, q.GetSubPerguntas("A", "sim").Select(x => x.ID));
        }
    }
}
