/*
 * Checks the chart data builders. GraficosService counts answers to one or two questions, over
 * student responses or over activities. GraficosPublicacoesService does the same for published
 * evaluations by participants. Each InfoGrafico is a series whose values are keyed by field. The
 * chart's Tipologia decides whether the values are counts or percentages.
 */
using System.Collections.Generic;
using System.Linq;
using PAAServices.Atividades;
using PAAServices.Graficos;
using PAAServices.GraficosPublicacoes;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;
using Xunit;
using Resposta = PAAServices.Questionarios.PerguntaComRespostas.Resposta;
using TipoGrafico = PAAServices.Graficos.TipoGrafico;

namespace PAAServices.Tests
{
    public class GraficosTests
    {
        private static List<Resposta> R(params string[] textos) => textos.Select(t => new Resposta { ID = t, ValorText = t }).ToList();

        private static Atividade Atividade(string[] categorias, string[] publico)
        {
            var a = new Atividade { NomeUtilizador = "Ana" };
            a.Questionario[Proposta.CategoriaModalidade] = R(categorias);
            a.Questionario[Proposta.PublicoAlvo] = R(publico);
            return a;
        }

        /// <summary>
        /// Maps each series to its single value, so it needs series with one value each and
        /// distinct names.
        /// </summary>
        private static Dictionary<string, double> Valores(List<InfoGrafico> info) =>
            info.ToDictionary(x => x.SerieName, x => x.DicValues.Single().Value);

        [Fact]
        public void StudentAnswersCountTheFirstAnswerOfEachAndMatchIgnoringAccentsAndCase()
        {
            // Opcao1 is the key of the question to chart, and the percentage kind turns counts
            // into shares.
            var g = new Grafico(1) { Opcao1 = "q", Tipologia = TipoGrafico.barrasPercentagem };
            var respostas = new List<StudentResponse>
            {
                new StudentResponse { Respostas = { ["q"] = R("Não", "Sim") } },
                new StudentResponse { Respostas = { ["q"] = R("nao") } },
                new StudentResponse { Respostas = { ["q"] = R("Sim") } },
                new StudentResponse(),
            };

            var v = Valores(GraficosService.GetSingleColumnData(g, respostas));

            // Each spelling becomes its own series, in order of first appearance.
            Assert.Equal(new[] { "Não", "nao", "Sim" }, v.Keys);
            // Não and nao count as one answer, matched ignoring accents and case: 2 of the 3
            // responses that answered, 66.67. Sim counts only the third response, 33.33. The first
            // response's second answer is ignored, and the response without an answer is left out
            // of the total.
            Assert.Equal(66.67, v["Não"], 2);
            Assert.Equal(66.67, v["nao"], 2);
            Assert.Equal(33.33, v["Sim"], 2);
        }

        [Fact]
        public void ObjectivesAreChartedByTheirSiglaAndAChartWithoutKindCountsActivities()
        {
            var g = new Grafico(1) { Opcao1 = Proposta.ObjetivosProjEdu, Tipologia = TipoGrafico.Undefined };
            var objetivos = new List<ObjetivoPlanoAnual> { new ObjetivoPlanoAnual { Sigla = "O1", Descricao = "Ler mais" } };
            var a1 = new Atividade { NomeUtilizador = "Ana" };
            a1.Questionario[Proposta.ObjetivosProjEdu] = R("Ler mais", "Livre");
            var a2 = new Atividade { NomeUtilizador = "Rui" };
            a2.Questionario[Proposta.ObjetivosProjEdu] = R("Ler mais");

            var info = GraficosService.GetSingleColumnData(g, new List<Atividade> { a1, a2 }, objetivos);

            // Ler mais matches the objective's description and is charted as its sigla O1. Livre
            // matches no objective and keeps its text.
            Assert.Equal(new[] { "O1", "Livre" }, info.Select(x => x.FieldName));
            // The Undefined kind counts activities: both chose Ler mais, and one chose Livre.
            Assert.Equal(new[] { 2d, 1d }, info.Select(x => x.DicValues[x.FieldName]));
        }

        [Fact]
        public void CrossTabsOfActivitiesGiveTheShareOfAllSecondAnswersUnlessAbsolute()
        {
            var atividades = new List<Atividade>
            {
                Atividade(new[] { "Visita" }, new[] { "Alunos", "Pais" }),
                Atividade(new[] { "Visita" }, new[] { "Alunos" }),
                Atividade(new[] { "Palestra" }, new[] { "Pais" }),
            };
            var g = new Grafico(1) { Opcao1 = Proposta.CategoriaModalidade, Opcao2 = Proposta.PublicoAlvo, Tipologia = TipoGrafico.Undefined };

            var pct = GraficosService.GetMultiColumnData(g, atividades, new List<ObjetivoPlanoAnual>());
            g.Tipologia = TipoGrafico.barrasAbsolutas;
            var abs = GraficosService.GetMultiColumnData(g, atividades, new List<ObjetivoPlanoAnual>());

            // There is one series per first answer, in order of appearance.
            Assert.Equal(new[] { "Visita", "Palestra" }, pct.Select(x => x.SerieName));
            // Any kind but absolute divides by all second answers across the activities. Alunos,
            // Pais, Alunos and Pais make 4, so Visita with Alunos is 2 of 4, 50, and Visita with
            // Pais is 1 of 4, 25.
            Assert.Equal(50, pct[0].DicValues["Alunos"]);
            Assert.Equal(25, pct[0].DicValues["Pais"]);
            // Absolute counts keep the Alunos, Pais order in every series, with 0 where Palestra
            // has no Alunos.
            Assert.Equal(new[] { 2d, 1d }, abs[0].DicValues.Values);
            Assert.Equal(new[] { 0d, 1d }, abs[1].DicValues.Values);
        }

        [Fact]
        public void PublishedChartsOfParticipantsCrossTheTwoQuestions()
        {
            var g = new GraficoPublicacoes { Opcao1 = "grau", Opcao2 = "perfil", Tipologia = GraficosPublicacoes.TipoGrafico.barrasPercentagem };
            var avaliacoes = new List<AvaliacaoParticipanteNaoAluno>
            {
                new AvaliacaoParticipanteNaoAluno { Respostas = { ["grau"] = R("Bom"), ["perfil"] = R("Pai") } },
                new AvaliacaoParticipanteNaoAluno { Respostas = { ["grau"] = R("Bom"), ["perfil"] = R("Docente") } },
                new AvaliacaoParticipanteNaoAluno { Respostas = { ["grau"] = R("Fraco"), ["perfil"] = R("Pai") } },
                new AvaliacaoParticipanteNaoAluno { Respostas = { ["perfil"] = R("Pai") } },
            };

            var info = GraficosPublicacoesService.GetMultiColumnData(g, avaliacoes);

            // Only given grau answers become series, so the participant without grau adds none.
            Assert.Equal(new[] { "Bom", "Fraco" }, info.Select(x => x.SerieName));
            // Each combination seen once counts as one in four, 25. A combination never seen, such
            // as Fraco with Docente, is present with 0.
            Assert.Equal(25, info[0].DicValues["Pai"]);
            Assert.Equal(25, info[0].DicValues["Docente"]);
            Assert.Equal(0, info[1].DicValues["Docente"]);
            // A null list gives no data, and the cast picks the overload that takes the evaluation
            // list.
            Assert.Empty(GraficosPublicacoesService.GetSingleColumnData(g, (List<AvaliacaoParticipanteNaoAluno>)null));
        }
    }
}
