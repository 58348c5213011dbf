/*
 * Stores chart definitions (GraficoPublicacoes) through SisoDb sessions and turns collected
 * answers into chart data. Each storage method opens its own session from DB.GetSession and
 * disposes it before returning, and the class holds no state between calls. The data methods read
 * the question keys g.Opcao1 and g.Opcao2 from a chart definition. They gather answers to those
 * questions from activities, student responses or AvaliacaoParticipanteNaoAluno records, then
 * count the records holding each answer value. Results are raw counts when g.Tipologia is
 * barrasAbsolutas and percentages of all gathered answers otherwise.
 */
using System.Collections.Generic;
using System.Linq;
using SisoDb.Linq;
using MilaLia.Core.Extensions.Collections;
using MilaLia.Core.Extensions.String;
using System;
using System.Web;
using SisoDb;
using PAAServices.Atividades;
using PAAServices.Graficos;


namespace PAAServices.GraficosPublicacoes
{
    /// <summary>
    /// All members are static, so callers use the class without creating an instance, and
    /// concurrent calls share nothing but the database.
    /// </summary>
    public class GraficosPublicacoesService
    {
        /// <summary>
        /// Obtém a lista de graficos
        /// </summary>
        public static List<GraficoPublicacoes> Get()
        {
            using (var session = DB.GetSession())
            {
                // ToList runs the query while the session is still open; returning an
                // unmaterialized query would leave it to run after the using block has disposed
                // the session.
                return session.Query<GraficoPublicacoes>().ToList().Select(x => x).ToList();
            }
        }

        /// <summary>
        /// Obtém um grafico
        /// </summary>
        public static GraficoPublicacoes Get(int idGraph)
        {
            using (var session = DB.GetSession())
            {
                // The Id filter is applied in the query, and FirstOrDefault yields null when no
                // stored chart has that id.
                return session.Query<GraficoPublicacoes>().Where(x => x.Id == idGraph).ToList().Select(x => x).FirstOrDefault();
            }
        }

        /// <summary>
        /// Guarda um Grafico
        /// </summary>
        public static GraficoPublicacoes Save(GraficoPublicacoes g)
        {
            using (var session = DB.GetSession())
            {
                // IsNew picks between Insert and Update, so the same method serves both creating
                // and editing a chart.
                if (g.IsNew())
                    session.Insert(g);
                else
                    session.Update(g);
            }

            // Returns the same instance that was passed in, not a reloaded copy.
            return g;
        }


        /// <summary>
        /// Remove um Grafico da DB
        /// </summary>
        public static void Delete(GraficoPublicacoes g)
        {
            using (var session = DB.GetSession())
            {
                // Only g.Id is used: every stored chart with that id is deleted, whatever g's
                // other fields hold.
                session.DeleteByQuery<GraficoPublicacoes>(x => x.Id == g.Id);
            }
        }


        /// <summary>
        /// Obtém a informação dos graficos multicoluna
        /// </summary>
        public static List<InfoGrafico> GetMultiColumnData(GraficoPublicacoes g, List<Atividade> lAtividades)
        {
            // A null activity list gives an empty result rather than an exception, and so does a
            // list in which no activity answered Opcao1.
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lAtividades == null)
                return lGraficos;

            // Flattens every activity's answers to Opcao2, with an empty list passed as the
            // fallback for activities lacking that key. Its distinct values become the columns,
            // and its total count is the percentage denominator.
            var lInquiryInfo = lAtividades.SelectMany(x => x.GetAnalysisData(true).Try(g.Opcao2, new List<Questionarios.PerguntaComRespostas.Resposta>())); //pergunta da verticalidade


            // Distinct Opcao1 answer values become the series, one InfoGrafico per value.
            var lSeries = lAtividades.SelectMany(x => x.GetAnalysisData(true).Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>())).Select(x => x.ValorText).Distinct();
            var lFields = lInquiryInfo.Select(x => x.ValorText).Distinct();

            foreach (var nomeSerie in lSeries)
            {
                Dictionary<string, double> dValores = new Dictionary<string, double>();

                foreach (var field in lFields)
                {

                    // An activity counts for a (series, field) cell when it has at least one
                    // Opcao1 answer equal to the series and at least one Opcao2 answer equal to
                    // the field. An activity with several answers can therefore count in several
                    // cells.
                    var lActivitiesSer = lAtividades.FindAll(x => x.GetAnalysisData(true).ContainsKey(g.Opcao1) && x.GetAnalysisData(true)[g.Opcao1].Count() > 0 &&
                                x.GetAnalysisData(true)[g.Opcao1].Select(f => f.ValorText).Contains(nomeSerie) &&
                                x.GetAnalysisData(true).ContainsKey(g.Opcao2) && x.GetAnalysisData(true)[g.Opcao2].Count() > 0 &&
                                x.GetAnalysisData(true)[g.Opcao2].Select(f => f.ValorText).Contains(field)).ToList();

                    if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                    {
                        dValores[field] = lActivitiesSer.Count();
                    }
                    else
                    {
                        // The denominator is every Opcao2 answer across all activities, not the
                        // series total. For example, 3 matching activities and 12 Opcao2 answers
                        // give 3 × 100 / 12 = 25. It cannot be zero here, because with no Opcao2
                        // answers lFields is empty and this loop never runs. As lInquiryInfo is a
                        // deferred query, each Count reruns GetAnalysisData on every activity.
                        dValores[field] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfo.Count();
                    }
                }

                // Columns live only as dictionary keys, so FieldName is left empty. Fields with no
                // matching activity still get a 0 entry.
                lGraficos.Add(new InfoGrafico() { SerieName = nomeSerie, FieldName = "", DicValues = dValores });

            }

            return lGraficos;
        }


        /// <summary>
        /// Obtém a informação dos graficos unicoluna
        /// </summary>
        public static List<InfoGrafico> GetSingleColumnData(GraficoPublicacoes g, List<Atividade> lAtividades)
        {
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lAtividades == null)
                return lGraficos;

            // Opcao1 answers from all activities are both the source of the series values and,
            // through their count, the percentage denominator.
            var lInquiryInfo = lAtividades.SelectMany(x => x.GetAnalysisData(true).Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>()));
            var lSeries = lInquiryInfo.Select(f => f.ValorText).Distinct();

            foreach (var Serie in lSeries)
            {
                Dictionary<string, double> dValores = new Dictionary<string, double>();

                // Selects the activities having at least one Opcao1 answer equal to this series
                // value.
                var lActivitiesSer = lAtividades.FindAll(x =>
                            x.GetAnalysisData(true).ContainsKey(g.Opcao1) &&
                            x.GetAnalysisData(true)[g.Opcao1].Count() > 0 &&
                            x.GetAnalysisData(true)[g.Opcao1].Select(f => f.ValorText).Contains(Serie)).ToList();

                if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                {
                    dValores[Serie] = lActivitiesSer.Count();
                }
                else
                {
                    // For example, 4 matching activities out of 20 Opcao1 answers give 20. When
                    // each activity gives one answer, the values across series add up to 100.
                    dValores[Serie] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfo.Count();
                }

                // Each entry holds a single bar, so SerieName and FieldName both carry the answer
                // value, which is also the only dictionary key.
                lGraficos.Add(new InfoGrafico() { SerieName = Serie, FieldName = Serie, DicValues = dValores });
            }

            return lGraficos;
        }

        /// <summary>
        /// Obtém a informação dos graficos multicolluna
        /// </summary>
        public static List<InfoGrafico> GetMultiColumnData(GraficoPublicacoes g, List<StudentResponse> lRespostas)
        {
            // Same crossing as the activity version, but the answers come straight from each
            // StudentResponse's Respostas dictionary instead of GetAnalysisData.
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lRespostas == null)
                return lGraficos;


            // Opcao2 answers across all responses give the columns and the percentage denominator.
            var lInquiryInfoSerie = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao2, new List<Questionarios.PerguntaComRespostas.Resposta>())); //pergunta da verticalidade

            var lSeries = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>())).Select(x => x.ValorText).Distinct();
            var lFields = lInquiryInfoSerie.Select(x => x.ValorText).Distinct();

            foreach (var nomeSerie in lSeries)
            {
                Dictionary<string, double> dValores = new Dictionary<string, double>();

                foreach (var field in lFields)
                {

                    // A response counts for the cell only if it holds the series value among its
                    // Opcao1 answers and the field value among its Opcao2 answers.
                    var lActivitiesSer = lRespostas.FindAll(x => x.Respostas.ContainsKey(g.Opcao1) && x.Respostas[g.Opcao1].Count() > 0 &&
                                x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(nomeSerie) &&
                                x.Respostas.ContainsKey(g.Opcao2) && x.Respostas[g.Opcao2].Count() > 0 &&
                                x.Respostas[g.Opcao2].Select(f => f.ValorText).Contains(field)).ToList();

                    if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                    {
                        dValores[field] = lActivitiesSer.Count();
                    }
                    else
                    {
                        // For example, 5 matching responses out of 40 Opcao2 answers give 12.5.
                        dValores[field] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfoSerie.Count();
                    }
                }

                lGraficos.Add(new InfoGrafico() { SerieName = nomeSerie, FieldName = "", DicValues = dValores });

            }

            return lGraficos;
        }


        /// <summary>
        /// Obtém a informação dos graficos multicoluna para avaliações PA+
        /// </summary>
        public static List<InfoGrafico> GetMultiColumnData(GraficoPublicacoes g, List<AvaliacaoParticipanteNaoAluno> lRespostas)
        {
            // Same crossing again, applied to the Respostas of AvaliacaoParticipanteNaoAluno
            // records.
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lRespostas == null)
                return lGraficos;


            // Opcao2 answers across all records give the columns and the percentage denominator.
            var lInquiryInfoSerie = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao2, new List<Questionarios.PerguntaComRespostas.Resposta>())); //pergunta da verticalidade

            var lSeries = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>())).Select(x => x.ValorText).Distinct();
            var lFields = lInquiryInfoSerie.Select(x => x.ValorText).Distinct();

            foreach (var nomeSerie in lSeries)
            {
                Dictionary<string, double> dValores = new Dictionary<string, double>();

                foreach (var field in lFields)
                {

                    // Both questions must be answered, and the values must match the current
                    // series and field.
                    var lActivitiesSer = lRespostas.FindAll(x => x.Respostas.ContainsKey(g.Opcao1) && x.Respostas[g.Opcao1].Count() > 0 &&
                                x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(nomeSerie) &&
                                x.Respostas.ContainsKey(g.Opcao2) && x.Respostas[g.Opcao2].Count() > 0 &&
                                x.Respostas[g.Opcao2].Select(f => f.ValorText).Contains(field)).ToList();

                    if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                    {
                        dValores[field] = lActivitiesSer.Count();
                    }
                    else
                    {
                        // The share is measured against all Opcao2 answers, so with 2 matches out
                        // of 8 answers the cell holds 25.
                        dValores[field] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfoSerie.Count();
                    }
                }

                lGraficos.Add(new InfoGrafico() { SerieName = nomeSerie, FieldName = "", DicValues = dValores });

            }

            return lGraficos;
        }


        /// <summary>
        /// Obtém a informação dos graficos unicoluna
        /// </summary>
        public static List<InfoGrafico> GetSingleColumnData(GraficoPublicacoes g, List<StudentResponse> lRespostas)
        {
            // Single-column counting over StudentResponse records, keyed only by g.Opcao1.
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lRespostas == null)
                return lGraficos;

            var lInquiryInfo = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>()));
            // Null and empty answer texts merge into one "" series, so the value later used as a
            // dictionary key is never null.
            var lSeries = lInquiryInfo.Select(f => string.IsNullOrEmpty(f.ValorText) ? "" : f.ValorText).Distinct();

            foreach (var Serie in lSeries)
            {

                Dictionary<string, double> dValores = new Dictionary<string, double>();

                // Selects the responses having at least one Opcao1 answer whose text equals this
                // series value.
                List<StudentResponse> lActivitiesSer = lRespostas.FindAll(x =>
                            x.Respostas.ContainsKey(g.Opcao1) &&
                            x.Respostas[g.Opcao1].Count() > 0 &&
                            x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(Serie)).ToList();

                if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                {
                    dValores[Serie] = lActivitiesSer.Count();
                }
                else
                {
                    // Divides by all Opcao1 answers gathered, so 6 matches out of 30 answers give
                    // 20.
                    dValores[Serie] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfo.Count();
                }

                // One bar per entry, with the answer value as series name, field name and sole
                // key.
                lGraficos.Add(new InfoGrafico() { SerieName = Serie, FieldName = Serie, DicValues = dValores });
            }

            return lGraficos;
        }


        /// <summary>
        /// Obtém a informação dos graficos unicoluna avaliçaões Pa+
        /// </summary>
        public static List<InfoGrafico> GetSingleColumnData(GraficoPublicacoes g, List<AvaliacaoParticipanteNaoAluno> lRespostas)
        {
            // Single-column counting over AvaliacaoParticipanteNaoAluno records, keyed only by
            // g.Opcao1.
            List<InfoGrafico> lGraficos = new List<InfoGrafico>();

            if (lRespostas == null)
                return lGraficos;

            var lInquiryInfo = lRespostas.SelectMany(x => x.Respostas.Try(g.Opcao1, new List<Questionarios.PerguntaComRespostas.Resposta>()));
            // Series are the distinct Opcao1 answer texts, taken as they are without mapping null
            // to "".
            var lSeries = lInquiryInfo.Select(f => f.ValorText).Distinct();

            foreach (var Serie in lSeries)
            {

                Dictionary<string, double> dValores = new Dictionary<string, double>();

                // Selects the records having at least one Opcao1 answer equal to this series
                // value.
                List<AvaliacaoParticipanteNaoAluno> lActivitiesSer = lRespostas.FindAll(x =>
                            x.Respostas.ContainsKey(g.Opcao1) &&
                            x.Respostas[g.Opcao1].Count() > 0 &&
                            x.Respostas[g.Opcao1].Select(f => f.ValorText).Contains(Serie)).ToList();

                if (g.Tipologia == TipoGrafico.barrasAbsolutas)
                {
                    dValores[Serie] = lActivitiesSer.Count();
                }
                else
                {
                    // For example, 3 matches out of 15 Opcao1 answers give 20.
                    dValores[Serie] = (float)lActivitiesSer.Count() * 100f / (float)lInquiryInfo.Count();
                }

                // Series name and field name are both the answer value, matching the single key in
                // DicValues.
                lGraficos.Add(new InfoGrafico() { SerieName = Serie, FieldName = Serie, DicValues = dValores });
            }

            return lGraficos;
        }
    }
}
