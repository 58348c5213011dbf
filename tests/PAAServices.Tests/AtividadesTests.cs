/*
 * Exercises Atividade. Commands passed to Apply change its state, flags and answers and add lines
 * to ListaHistorico. Readers such as Nome, Meses and GetAnswer turn the questionnaire's answers
 * into values, and AtividadeCronologiaComparer sorts activities. Answers are lists of Resposta
 * stored in Questionario under a Proposta question key. The date tests set the current culture to
 * pt-PT, since the expected texts hold day-month-year dates.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using PAAServices.Atividades;
using PAAServices.Questionarios;
using Xunit;
using Resposta = PAAServices.Questionarios.PerguntaComRespostas.Resposta;

namespace PAAServices.Tests
{
    public class AtividadesTests
    {
        /// <summary>
        /// Every command uses this time, which the history lines show as 05-10-2023 14:30:00.
        /// </summary>
        private static readonly DateTime Quando = new DateTime(2023, 10, 5, 14, 30, 0);

        /// <summary>
        /// Each text serves as both the answer's ID and its shown text.
        /// </summary>
        private static List<Resposta> R(params string[] textos) => textos.Select(t => new Resposta { ID = t, ValorText = t }).ToList();

        private static Atividade Com(string pergunta, params Resposta[] respostas)
        {
            // Builds an activity with one answered question.
            var a = new Atividade { AnoLetivo = 2023, NomeUtilizador = "Ana" };
            a.Questionario[pergunta] = respostas.ToList();
            return a;
        }

        [Fact]
        public void AChangeOfStateMovesTheActivityAndWritesItsHistoryLine()
        {
            var a = new Atividade();

            a.Apply(new ChangeStateCommand("Ana", Quando, EstadoAtivade.Submetida));

            Assert.Equal(EstadoAtivade.Submetida, a.EstadoAtivade);
            Assert.Equal("Estado alterado para Submetida a 05-10-2023 14:30:00 por Ana", a.ListaHistorico.Single().LogText);
        }

        [Fact]
        public void CancellingMapsEachActiveStateToItsCancelledOneAndKeepsTheOthers()
        {
            // Processamento has no cancelled counterpart, so the state stays, but the cancellation
            // is still logged.
            var esperado = new Dictionary<EstadoAtivade, EstadoAtivade>
            {
                { EstadoAtivade.Submetida, EstadoAtivade.CanceladaSubmetida },
                { EstadoAtivade.Validada, EstadoAtivade.CanceladaValidada },
                { EstadoAtivade.Aprovada, EstadoAtivade.CanceladaAprovada },
                { EstadoAtivade.Processamento, EstadoAtivade.Processamento },
            };
            foreach (var par in esperado)
            {
                var a = new Atividade { EstadoAtivade = par.Key };

                a.Apply(new ChangeToCancelStateCommand("Rui", Quando));

                Assert.Equal(par.Value, a.EstadoAtivade);
                Assert.Equal("Atividade cancelada a 05-10-2023 14:30:00 por Rui", a.ListaHistorico.Single().LogText);
            }
        }

        [Fact]
        public void DeletingAndLockingMarkTheActivityAndAreLogged()
        {
            var a = new Atividade();

            a.Apply(new DeleteCommand("Rui", Quando));
            a.Apply(new LockCommand("Rui", Quando));

            Assert.True(a.Deleted);
            Assert.Equal(Quando, a.DeletedOn);
            Assert.True(a.Locked);
            // Lines are added in the order the commands were applied.
            Assert.Equal(new[] { "Atividade apagada a 05-10-2023 14:30:00 por Rui", "Atividade bloqueada a 05-10-2023 14:30:00 por Rui" },
                a.ListaHistorico.Select(x => x.LogText));
        }

        [Fact]
        public void AnAnswerIsAlwaysStoredButLoggedOnlyWhenApprovedAndANewTextAppears()
        {
            var a = Com(Proposta.Orcamento, R("100").ToArray());
            // The arguments are user, time, previous answers, question title, question key, new
            // answers and the activity's state. A submitted activity takes the new answer without
            // a history line.
            a.Apply(new ApplyQuestion("Ana", Quando, a.Questionario[Proposta.Orcamento], "Orçamento", Proposta.Orcamento, R("200"), EstadoAtivade.Submetida));
            Assert.Empty(a.ListaHistorico);
            Assert.Equal("200", a.Orcamento());

            a.Apply(new ApplyQuestion("Ana", Quando, R("A", "B"), "Turmas", Proposta.Turmas, R("A"), EstadoAtivade.Aprovada));
            // The activity is approved, but A was already among the previous answers, so nothing
            // is logged.
            Assert.Empty(a.ListaHistorico);

            a.Apply(new ApplyQuestion("Ana", Quando, R("A", "B"), "Turmas", Proposta.Turmas, R("A", "C"), EstadoAtivade.Aprovada));
            // C is new, so the change is logged, showing the previous answers joined by
            // semicolons.
            Assert.Equal("Resposta a pergunta 'Turmas' alterada de 'A;B' a 05-10-2023 14:30:00 por Ana", a.ListaHistorico.Single().LogText);
        }

        [Fact]
        public void AnEmptyCancellationReasonDoesNotEraseOneAndTheLegacyFieldMovesIntoTheText()
        {
            var a = new Atividade { MotivoCacelamento = "chuva" };

            // Assigning an empty text keeps chuva, now held in the text, and empties the legacy
            // field.
            a.MotivoCacelamentoText = "";

            Assert.Equal("chuva", a.MotivoCacelamentoText);
            Assert.Equal("", a.MotivoCacelamento);
        }

        [Fact]
        public void ReadersFallBackWhenTheQuestionHasNoAnswer()
        {
            var a = new Atividade();

            // With no answers the readers give empty text, term 0, the months list [0] and no
            // dates.
            Assert.Equal("", a.Nome());
            Assert.Equal(0, a.Periodo());
            Assert.Equal(new[] { 0 }, a.Meses());
            Assert.Empty(a.Datas());
            Assert.Equal("", a.GetAnswer(Proposta.Recursos));
        }

        [Fact]
        public void AnswersAreShownJoinedDatesInTimeOrderAndFreeObjectivesByTheirText()
        {
            var culture = CultureInfo.CurrentCulture;
            // The culture is changed for the whole thread, and finally restores it even when an
            // assertion fails.
            CultureInfo.CurrentCulture = new CultureInfo("pt-PT");
            try
            {
                var a = Com(Proposta.Datas, R("20-11-2023 das 09:00 às 10:00", "20-10-2023 das 14:30 às 16:00", "20-10-2023 das 09:15 às 10:00").ToArray());
                a.Questionario[Proposta.ObjetivosProjEdu] = new List<Resposta> { new Resposta { ID = "", ValorText = "Ler mais" }, new Resposta { ID = "OB2", ValorText = "Contar" } };
                a.Questionario[Proposta.Escolas] = R("EB1", "EB2");

                // Dates are ordered by day and then by start time, so 09:15 comes before 14:30 on
                // 20-10. They are joined with a semicolon and a space.
                Assert.Equal("20-10-2023 das 09:15 às 10:00; 20-10-2023 das 14:30 às 16:00; 20-11-2023 das 09:00 às 10:00", a.GetAnswer(Proposta.Datas));
                // The free objective has an empty ID and is shown by its text; the other is shown
                // by its ID, OB2.
                Assert.Equal("Ler mais, OB2", a.GetAnswer(Proposta.ObjetivosProjEdu));
                Assert.Equal("EB1, EB2", a.GetAnswer(Proposta.Escolas));
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
        }

        private static Atividade Calendarizada(string periodo, string[] meses, string data)
        {
            // The term travels in the Calendarizacao answer's ID and the months in the Mes
            // answers' IDs.
            var a = Com(Proposta.Calendarizacao, new Resposta { ID = periodo, ValorText = "" });
            a.Questionario[Proposta.Mes] = meses.Select(m => new Resposta { ID = m, ValorText = m }).ToList();
            if (data != null) a.Questionario[Proposta.Datas] = R(data);
            // Nome holds term|months|date, so the sorted order can be read from the names.
            a.Questionario[Proposta.NomeAtividade] = R(periodo + "|" + string.Join(",", meses) + "|" + data);
            return a;
        }

        [Fact]
        public void ChronologyGoesByTermThenMonthsBeforeNoneThenFirstDateWithAutumnOpeningTheYear()
        {
            var culture = CultureInfo.CurrentCulture;
            CultureInfo.CurrentCulture = new CultureInfo("pt-PT");
            try
            {
                var atividades = new List<Atividade>
                {
                    Calendarizada("0", new string[0], null),
                    Calendarizada("2", new[] { "3" }, null),
                    Calendarizada("1", new string[0], "14-11-2023 das 10:00 às 11:00"),
                    Calendarizada("2", new[] { "10", "3" }, null),
                    Calendarizada("1", new[] { "12" }, null),
                    Calendarizada("1", new string[0], "13-11-2023 das 10:00 às 11:00"),
                };

                atividades.Sort(new AtividadeCronologiaComparer());

                // Term 1 comes before term 2, and term 0 goes last. Within a term, activities with
                // months come before those without, and those without months are ordered by their
                // first date. 10,3 comes before 3, with autumn months starting the year.
                Assert.Equal(new[] { "1|12|", "1||13-11-2023 das 10:00 às 11:00", "1||14-11-2023 das 10:00 às 11:00", "2|10,3|", "2|3|", "0||" },
                    atividades.Select(x => x.Nome()));
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
        }
    }
}
