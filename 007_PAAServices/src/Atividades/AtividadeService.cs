/*
 * Static data-access and workflow operations for the activities (Atividade) of a yearly plan. Each
 * method opens its own session from DB.GetSession and disposes it before returning, so no state is
 * shared between calls. Most reads skip rows with Deleted set, and many first look up the plan for
 * a school year, returning an empty result or 0 when there is none. Every write in this class goes
 * through Save, which numbers newly submitted activities and then inserts or updates. Approval,
 * publication, proponent change, bulk answer update and the year rollover in RecuperaAtividades
 * all build on it.
 */
using MilaLia.Core.Extensions;
using PAAServices.Estruturas;
using PAAServices.Momentos;
using PAAServices.Questionarios;
using PAAServices.Turmas;
using SisoDb;
using SisoDb.Linq;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;

namespace PAAServices.Atividades
{
    /// <summary>
    /// Has no fields; every member is static and works only through its arguments and the database.
    /// </summary>
    public class AtividadeService
    {
        /// <summary>
        /// True when at least one non-deleted activity uses the given cancellation reason id. All
        /// matches are loaded into a list before it tests for any element.
        /// </summary>
        public static bool CheckMotivoEmUso(int idMotivo)
        {
            using (var s = DB.GetSession())
            {
                var query = s.Query<Atividade>().Where(x => x.Deleted == false && x.IDMotivoCancelamento == idMotivo).ToList();
                return (query != null && query.Any());
            }
        }

        /// <summary>
        /// Groups, by school year, the free-text cancellation reasons of non-deleted activities
        /// that use the given reason id. Example: texts A (2022), empty (2022) and B (2023) give
        /// {2022: [A], 2023: [B]}.
        /// </summary>
        public static Dictionary<int,List<string>> GetMotivos(int idMotivo)
        {
            using (var s = DB.GetSession())
            {
                var atv = s.Query<Atividade>().Where(x => x.Deleted == false && x.IDMotivoCancelamento == idMotivo).ToList();
                var motivosManuais = atv.Select(x => new { x.MotivoCacelamentoText, x.AnoLetivo }).ToList();
                // Null or empty texts are dropped first, so a year whose activities all lack text
                // gets no key at all.
                motivosManuais.RemoveAll(x => string.IsNullOrEmpty(x.MotivoCacelamentoText));
                Dictionary<int, List<string>> result = new Dictionary<int, List<string>>();
                // For each distinct year the filtered list is scanned again. Texts keep their
                // original order, and duplicate texts within a year are kept.
                motivosManuais.Select(x => x.AnoLetivo).Distinct().ToList().ForEach(x => result[x] = motivosManuais.ToList().FindAll(f => f.AnoLetivo == x).Select(f => f.MotivoCacelamentoText).ToList());

                return result;
            }
        }

        /// <summary>
        /// Persists the activity and returns the same instance, now carrying any Numero assigned
        /// here and, for new rows, CreatedOn.
        /// </summary>
        public static Atividade Save(Atividade a)
        {
            using (var s = DB.GetSession())
            {
                //atribui o numero da atividade
                if (a.Numero == 0 && a.EstadoAtivade == EstadoAtivade.Submetida && a.AnoLetivo >= 2023)
                {
                    // Numbering applies only to activities with no number yet, in state Submetida
                    // and in school year 2023 or later. Get opens its own second session. The new
                    // number is one above the highest Numero among the plan's non-deleted
                    // activities. Example: existing numbers 3, 7 and 0 give 8; an empty plan gives
                    // 1.
                    List<Atividade> credenciaisPlano = Get(a.IDPlanoAnual);
                    int idExistente = credenciaisPlano.Any() ? credenciaisPlano.Max(x => x.Numero) : 0;
                    a.Numero = idExistente + 1;
                }            

                // IsNew decides between insert and update; only inserts stamp CreatedOn, using
                // local time.
                if (a.IsNew())
                {
                    a.CreatedOn = DateTime.Now;
                    s.Insert(a);
                }
                else
                {
                    s.Update(a);
                }
            }
            return a;
        }

        /// <summary>
        /// True when the school year has any non-deleted activity whose Plurianual flag is false.
        /// </summary>
        public static bool HasAtividadesNaoPlurianuais(int anoLetivo)
        {
            using (var s = DB.GetSession())
            {
                return s.Query<Atividade>().Any(x => x.AnoLetivo == anoLetivo && x.Plurianual == false && x.Deleted == false);
            }
        }

        /// <summary>
        /// True when the school year has any non-deleted activity at all, whatever its state.
        /// </summary>
        public static bool HasAtividades(int anoLetivo)
        {
            using (var s = DB.GetSession())
            {
                return s.Query<Atividade>().Any(x => x.AnoLetivo == anoLetivo && x.Deleted == false);
            }
        }

        /// <summary>
        /// Returns every non-deleted activity of one plan. Save uses it for numbering and
        /// RecuperaAtividades uses it to read the previous year's plan.
        /// </summary>
        public static List<Atividade> Get(int IDPlanoAnual)
        {
            using (var s = DB.GetSession())
            {
                return s.Query<Atividade>().Where(x => x.IDPlanoAnual == IDPlanoAnual && x.Deleted == false).ToList().Select(x => x).ToList();
            }
        }

        /// <summary>
        /// Returns null for an unknown or soft-deleted id.
        /// </summary>
        public static Atividade GetById(int IDAtividade)
        {
            using (var s = DB.GetSession())
            {
                return s.Query<Atividade>().Where(x => x.Id == IDAtividade && x.Deleted == false).FirstOrDefault();
            }
        }

        /// <summary>
        /// Public listing. It returns nothing unless the year's plan exists and
        /// DisponovelParaConsulta is set. Otherwise it returns only published, non-deleted
        /// activities, optionally ordered by AtividadeCronologiaComparer. If several plans share
        /// the year, the first one returned is used.
        /// </summary>
        public static List<Atividade> GetAllDataPublicada(int anoLetivo, bool sortedByDates)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList().FirstOrDefault();
                if (plano == null || !plano.DisponovelParaConsulta)
                {
                    return new List<Atividade>();
                }
                var atividades = s.Query<Atividade>().Where(x => x.Publicado && x.IDPlanoAnual == plano.Id && x.Deleted == false).ToList().Select(x => x).ToList();
                if (sortedByDates)
                {
                    atividades.Sort(new AtividadeCronologiaComparer());
                }
                return atividades;
            }
        }
        /// <summary>
        /// Same gate on plan existence and DisponovelParaConsulta as GetAllDataPublicada. It
        /// includes unpublished activities and excludes only those still in Processamento.
        /// </summary>
        public static List<Atividade> GetAllData(int anoLetivo, bool sortedByDates)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return new List<Atividade>();
                }
                if( !plano.First().DisponovelParaConsulta)
                {
                    return new List<Atividade>();
                }
                var atividades = s.Query<Atividade>().Where(x => x.EstadoAtivade != EstadoAtivade.Processamento && x.IDPlanoAnual == plano.First().Id && x.Deleted == false).ToList().Select(x => x).ToList();
                if (sortedByDates)
                {
                    atividades.Sort(new AtividadeCronologiaComparer());
                }
                return atividades;
            }
        }
        /// <summary>
        /// Print variant. It skips the DisponovelParaConsulta check, so it lists activities of a
        /// plan not yet open for consultation; the other filters match GetAllData.
        /// </summary>
        public static List<Atividade> GetAllDataImpressaoPAA(int anoLetivo, bool sortedByDates)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return new List<Atividade>();
                }
                var atividades = s.Query<Atividade>().Where(x => x.EstadoAtivade != EstadoAtivade.Processamento && x.IDPlanoAnual == plano.First().Id && x.Deleted == false).ToList().Select(x => x).ToList();
                if (sortedByDates)
                {
                    atividades.Sort(new AtividadeCronologiaComparer());
                }
                return atividades;
            }
        }

        /// <summary>
        /// Counts submitted, non-deleted activities of the year's plan that belong to at least one
        /// structure whose IDUtilizador is the given user. It returns 0 early when the year has no
        /// plan, no structures, or none owned by that user.
        /// </summary>
        public static int CheckDataToBeValidated(int anoLetivo, int idUtilizador)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return 0;
                }
                var estruturas = PAAServices.Estruturas.EstruturaService.Get(anoLetivo);
                if (estruturas.Count() == 0)
                {
                    return 0;
                }
                var listEstruturas = estruturas.Where(x => x.IDUtilizador == idUtilizador);
                if (listEstruturas.Count() == 0)
                {
                    return 0;
                }
                var lIdEstruturas = listEstruturas.Select(x => x.Id).ToList();

                // The structure test runs in memory after loading, by intersecting the user's
                // structure ids with the ids from the activity's Estrutura method. Example: the
                // user owns structures 4 and 9; an activity linked to 9 and 12 counts, one linked
                // only to 12 does not.
                return s.Query<Atividade>().Where(x => x.EstadoAtivade == EstadoAtivade.Submetida && x.IDPlanoAnual == plano.First().Id && x.EstadoAtivade != EstadoAtivade.CanceladaAprovada && x.EstadoAtivade != EstadoAtivade.CanceladaSubmetida && x.EstadoAtivade != EstadoAtivade.CanceladaValidada && x.Deleted == false).ToList()
                    .Where(f => lIdEstruturas.Intersect(f.Estrutura()).Any()).ToList().Count();
            }
        }
        /// <summary>
        /// Counts non-deleted activities of the year's plan that are Submetida or Validada; returns
        /// 0 when the year has no plan.
        /// </summary>
        public static int CheckDataToBeAproved(int anoLetivo)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return 0;
                }

                return s.Query<Atividade>().Where(x => (x.EstadoAtivade == EstadoAtivade.Submetida || x.EstadoAtivade == EstadoAtivade.Validada)
                                             && x.EstadoAtivade != EstadoAtivade.CanceladaAprovada && x.EstadoAtivade != EstadoAtivade.CanceladaSubmetida && x.EstadoAtivade != EstadoAtivade.CanceladaValidada && x.Deleted == false
                                             && x.IDPlanoAnual == plano.First().Id).ToList().Count();
            }
        }
        /// <summary>
        /// Returns the approved, non-deleted activities of the year's plan that are due for
        /// evaluation. An activity whose last date is not after now is due at once. Otherwise
        /// non-zero months decide if there are any, and failing that the plan's limit date for the
        /// activity's period decides.
        /// </summary>
        public static List<Atividade> CheckDataToBeEvaluated(int anoLetivo)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return new List<Atividade>();
                }
                var atividades = s.Query<Atividade>().Where(x => x.EstadoAtivade == EstadoAtivade.Aprovada && x.Deleted == false && x.IDPlanoAnual == plano.First().Id).ToList();
                List<Atividade> lstPorAvaliar = new List<Atividade>();

                foreach (Atividade atv in atividades)
                {
                    // Each Datas entry must start with a 10-character date that DateTime.Parse can
                    // read. Only the last entry is checked, so the order of Datas matters.
                    if (!atv.Datas().Any() || DateTime.Parse(atv.Datas().Last().Substring(0, 10)) > DateTime.Now)
                    {
                        var months = atv.Meses();
                        // Month 0 is discarded, so an activity whose months are all 0 falls
                        // through to the period rule.
                        months.RemoveAll(x => x == 0);
                        if (months.Any()) //Atividade que utiliza o campo meses em vez da data de realização
                        {
                            List<DateTime> lLastDayofMonths = new List<DateTime>();

                            foreach (int iMes in months)
                            {
                                int anoAxtual = anoLetivo;

                                // Months passing Between(1, 8) are placed in the next calendar
                                // year. Example: anoLetivo 2023 with months 10 and 3 gives
                                // 31/10/2023 and 31/03/2024.
                                if (iMes.Between(1, 8)) { anoAxtual++; } //É um mês do ano civil seguinte

                                lLastDayofMonths.Add(new DateTime(anoAxtual, iMes, DateTime.DaysInMonth(anoAxtual, iMes)));
                            }

                            // Only the latest month counts, and its date is midnight at the start
                            // of that month's last day. The activity becomes due once that moment
                            // has passed.
                            if (lLastDayofMonths.OrderBy(x => x).Last() > DateTime.Now) { continue; }
                        }
                        else //Atividade que utiliza a data de realização para comparar com o fim de periodo
                        {
                            DateTime? limitdate = null;

                            // Period 0 or 3 uses fim3p, period 1 uses inicio2p and period 2 uses
                            // inicio3p. Any other period value, or a null date on the plan, leaves
                            // limitdate null.
                            if (atv.Periodo() == 0 || atv.Periodo() == 3)
                            {
                                if (plano.First().fim3p != null)
                                {
                                    limitdate = (DateTime)plano.First().fim3p;
                                }
                            }
                            if (atv.Periodo() == 1)
                            {
                                if (plano.First().inicio2p != null)
                                {
                                    limitdate = (DateTime)plano.First().inicio2p;
                                }
                            }
                            if (atv.Periodo() == 2)
                            {
                                if (plano.First().inicio3p != null)
                                {
                                    limitdate = (DateTime)plano.First().inicio3p;
                                }
                            }

                            // Without a limit date the activity is never listed. Periods 0 and 3
                            // become due only strictly after the limit; periods 1 and 2 become due
                            // from the limit itself onward.
                            if (limitdate != null)
                            {
                                if (atv.Periodo() == 0 || atv.Periodo() == 3)
                                {
                                    if (DateTime.Now <= limitdate) { continue; }
                                }
                                else
                                {
                                    if (DateTime.Now < limitdate) { continue; }
                                }
                            }
                            else
                            {
                                continue;
                            }
                        }
                    }
                    // Reached either directly by the last-date test or after the month or period
                    // checks found the activity due.
                    lstPorAvaliar.Add(atv);
                }
                return lstPorAvaliar;
            }
        }

        /// <summary>
        /// Loads every approved or evaluated, non-deleted activity across all years. It keeps those
        /// having a date whose first 10 characters equal the day formatted by
        /// To_ddmmyyyy_ZeroPadded; this filter runs in memory.
        /// </summary>
        public static List<Atividade> GetDayActivities(DateTime dia)
        {
            using (var s = DB.GetSession())
            {
                return s.Query<Atividade>().Where(x => x.Deleted == false && (x.EstadoAtivade == EstadoAtivade.Aprovada || x.EstadoAtivade == EstadoAtivade.Avaliada)).ToList().Where(x => x.Datas().Select(f => f.Substring(0, 10)).Contains(dia.To_ddmmyyyy_ZeroPadded())).ToList();
            }
        }
        /// <summary>
        /// Each string in lDias must use the same 10-character form as the Datas prefixes. An
        /// activity matching several days is added once per day, so the result can hold duplicates.
        /// </summary>
        public static List<Atividade> GetDayActivities(List<string> lDias)
        {
            using (var s = DB.GetSession())
            {
                var atividades = s.Query<Atividade>().Where(x => x.Deleted == false && x.EstadoAtivade != EstadoAtivade.CanceladaAprovada && x.EstadoAtivade != EstadoAtivade.CanceladaSubmetida && x.EstadoAtivade != EstadoAtivade.CanceladaValidada && (x.EstadoAtivade == EstadoAtivade.Aprovada || x.EstadoAtivade == EstadoAtivade.Avaliada)).ToList();

                List<Atividade> lstAtiv = new List<Atividade>();

                foreach (string sData in lDias)
                {
                    lstAtiv.AddRange(atividades.Where(x => x.Datas().Select(f => f.Substring(0, 10)).Contains(sData)).ToList());
                }

                return lstAtiv;
            }
        }
        /// <summary>
        /// Like the list overload of GetDayActivities, but for submitted or validated activities,
        /// and it leaves out the activity whose id is idAtiv. Duplicates appear here in the same
        /// way.
        /// </summary>
        public static List<Atividade> GetDaySubmitedActivities(List<string> lDias, int idAtiv)
        {
            using (var s = DB.GetSession())
            {
                var atividades = s.Query<Atividade>().Where(x => x.Deleted == false && x.EstadoAtivade != EstadoAtivade.CanceladaAprovada && x.EstadoAtivade != EstadoAtivade.CanceladaSubmetida && x.EstadoAtivade != EstadoAtivade.CanceladaValidada && (x.EstadoAtivade == EstadoAtivade.Submetida || x.EstadoAtivade == EstadoAtivade.Validada) && x.Id != idAtiv).ToList();

                List<Atividade> lstAtiv = new List<Atividade>();

                foreach (string sData in lDias)
                {
                    lstAtiv.AddRange(atividades.Where(x => x.Datas().Select(f => f.Substring(0, 10)).Contains(sData)).ToList());
                }

                return lstAtiv;
            }
        }

        /// <summary>
        /// Returns the non-deleted, non-cancelled activities flagged Plurianual in the year's plan;
        /// returns empty when the year has no plan.
        /// </summary>
        public static List<Atividade> GetPlurianualActivities(int anoLetivo)
        {
            using (var s = DB.GetSession())
            {
                var plano = s.Query<PlanosAnuais.PlanoAnual>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                if (plano.Count() == 0)
                {
                    return new List<Atividade>();
                }
                return s.Query<Atividade>().Where(x => x.Deleted == false && x.EstadoAtivade != EstadoAtivade.CanceladaAprovada && x.EstadoAtivade != EstadoAtivade.CanceladaSubmetida && x.EstadoAtivade != EstadoAtivade.CanceladaValidada && x.Plurianual && x.IDPlanoAnual == plano.First().Id).ToList().Select(x => x).ToList();
            }
        }

        /// <summary>
        /// Sets ValorText to newValue on every answer to questionId in each listed activity, then
        /// saves each changed one separately through Save. Because of that, Save may also assign a
        /// Numero. Activities without the question are not saved.
        /// </summary>
        public static void UpdateAllValorTextAnswers(string questionId, string newValue, List<int> lIds)
        {
            using (var s = DB.GetSession())
            {
                var result = s.GetByIds<Atividade>(lIds.ToArray()).ToList().Select(x => x).ToList();

                foreach (Atividade atv in result)
                {
                    if (atv.Questionario.ContainsKey(questionId))
                    {
                        atv.Questionario[questionId].ForEach(x => x.ValorText = newValue);
                        Save(atv);
                    }
                }
            }
        }

        /// <summary>
        /// Rolls the previous year's activities into anoLetivo and returns a newline-joined report
        /// of those needing attention. The report is empty when none do. eqCalendarizacao maps
        /// previous moment ids to new ones. Plans must exist for both anoLetivo and anoLetivo - 1,
        /// since both plan Ids are read directly.
        /// </summary>
        public static string RecuperaAtividades(int anoLetivo, bool temAluno, bool temProfissional, bool temRecorrente, bool temEFA, string logIdEstrutura, string userName, Dictionary<int,int> eqCalendarizacao)
        {
            List<string> lweekendDays = new List<string>();
            List<string> lTurmasSemAtividade = new List<string>();

            // This writes into the caller's dictionary, so the entry persists after the call.
            eqCalendarizacao[0] = 0; //Tratar de forma automática caso a atividade seja criada no parent

            // These service steps run before any read below, so the questions, structures, classes
            // and moments read afterwards reflect what they produced for anoLetivo.
            QuestionarioService.RecoverLastYearQuestionary(anoLetivo);
            PAAServices.PlanosAnuais.PlanoAnualService.RecoverObjetivosPAAnterior(anoLetivo);
            EstruturaService.RecoverEstruturasAnoAnterior(anoLetivo, logIdEstrutura, userName);
            PAAServices.Equipas.EquipasService.RestoreEquipasAnoAnterior(anoLetivo);
            TurmaService.SincTurmasEAlunos(anoLetivo, temAluno, temProfissional, temRecorrente, temEFA, true);
            PAAServices.Professores.UserKeyWordService.Sinc(anoLetivo, temAluno, temProfissional, temRecorrente, temEFA);
            var ano = PAAServices.PlanosAnuais.PlanoAnualService.GetByAnoLetivo(anoLetivo);
            var lastYear = PAAServices.PlanosAnuais.PlanoAnualService.GetByAnoLetivo(anoLetivo - 1);
            // Holds the questions of anoLetivo's questionnaires other than AutoAvaliacao. Copied
            // answers to any question not in this set are removed.
            var lastYearQuestions = QuestionarioService.Get(anoLetivo).FindAll(x => x.ID != PAAServices.Questionarios.AutoAvaliacao.ID).SelectMany(x => x.Perguntas);

            var estruturas = PAAServices.Estruturas.EstruturaService.Get(anoLetivo);
            var turmas = TurmaService.Get(anoLetivo);
            var lastYearAtv = Get(lastYear.Id);
            // Holiday days of the new year. A shifted date that lands on one of them, or on a
            // weekend, is reported.
            var daysToDelete = (new InovarDal.DALIDENT.FeriadosAnoLetivoCollection()).Where(InovarDal.DALIDENT.FeriadosAnoLetivo.Columns.AnoLetivo, anoLetivo).Load().Select(x => x.Dia);

            List<PAAServices.Momentos.Momento> momentos = PAAServices.Momentos.MomentosService.Get(anoLetivo);

            foreach (Atividade atv in lastYearAtv)
            {
                // Pending activities are not carried over.
                if ((atv.EstadoAtivade == EstadoAtivade.Pendente || atv.Deleted))
                {
                    continue;
                }

                // The object read from the previous plan is changed in place into the new-year
                // record; with Id cleared, Save's IsNew check decides how it is stored.
                atv.Id = 0;

                //Initialization values
                atv.IDPlanoAnual = ano.Id;  //Atualizar Ano Letivo
                atv.IDUtilizadorCancelamento = 0;
                atv.IDUtilizadorDevolucao = 0;
                atv.AnoLetivo = anoLetivo;
                atv.Cancelado = false;
                // Every copy starts as Submetida and Plurianual, with Numero unchanged. Save
                // therefore numbers it only if its old Numero was 0.
                atv.EstadoAtivade = EstadoAtivade.Submetida;
                atv.Historico = new List<string>();
                atv.ListaHistorico = new List<RegistoHistorico>();
                atv.Locked = false;
                atv.MotivoCacelamentoText = "";
                atv.MotivoDevolucaoText = "";
                atv.NumeroRespostasDinamizadores = 0;
                atv.Publicado = false;
                atv.Plurianual = true;

                Dictionary<string, List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>> dTurmas = new Dictionary<string, List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>>();
                List<string> lKeysToDelete = new List<string>();

                foreach (var q in atv.Questionario)
                {
                    //Removem perguntas que não estão em uso
                    if (lastYearQuestions.FirstOrDefault(x => x.ID == q.Key) == null)
                    {
                        // Keys are removed after the loop, because the dictionary cannot change
                        // while it is being enumerated.
                        lKeysToDelete.Add(q.Key);
                        continue;
                    }
                    if (q.Key == Proposta.Calendarizacao)
                    {
                        foreach (var r in q.Value)
                        {
                            // Non-zero moment ids are translated through eqCalendarizacao, and the
                            // text becomes the new moment's Designacao. Every such id must be a
                            // key of the map, or the indexer throws KeyNotFoundException.
                            if (r.ID != "0")
                            {
                                r.ID = eqCalendarizacao[int.Parse(r.ID)].ToString();

                                r.ValorText = momentos.FirstOrDefault(x => x.Id.ToString() == r.ID).Designacao;
                            }
                        }
                    }

                    //Datas em dias de fim de semana e feriados nacionais e DH
                    if (q.Key == Proposta.Datas)
                    {
                        bool problemDate = false;
                        //Atualizar ano letivo e veriicar se está em dia útil
                        foreach (var pr in q.Value)
                        {
                            // The first 10 characters of each answer hold the date, and only that
                            // prefix is replaced, so any text after it is kept. An unparsable
                            // prefix leaves dtDate at MinValue and the answer unchanged. Example:
                            // 15/03/2023 becomes 15/03/2024, which is then flagged if that day is
                            // a weekend or holiday.
                            string sDateToConvert = pr.ValorText.Substring(0, 10);

                            DateTime dtDate = DateTime.MinValue;
                            DateTime.TryParse(sDateToConvert, out dtDate);

                            if (dtDate != DateTime.MinValue)
                            {
                                dtDate = dtDate.AddYears(1);

                                if (new DayOfWeek[2] { DayOfWeek.Sunday, DayOfWeek.Saturday }.Contains(dtDate.DayOfWeek) || daysToDelete.Contains(dtDate))
                                {
                                    problemDate = true;
                                }

                                pr.ValorText = pr.ValorText.Replace(sDateToConvert, dtDate.To_ddmmyyyy_ZeroPadded());
                            }
                        }
                        // An activity is listed once, however many of its dates are problematic.
                        if (problemDate)
                        {
                            lweekendDays.Add(" - " + atv.Nome().Replace(Environment.NewLine, "").Trim());
                        }
                    }

                    //Turmas
                    if (q.Key == Proposta.Turmas)
                    {
                        //Atualizar ano letivo
                        List<PAAServices.Questionarios.PerguntaComRespostas.Resposta> newTurmas = new List<Questionarios.PerguntaComRespostas.Resposta>();
                        foreach (var pr in q.Value)
                        {
                            // Classes are matched by the display text NomeReduzido + " - " + Nome.
                            // The answer ID is rewritten to the new class id, and classes without
                            // a match are dropped.
                            var turma = turmas.FirstOrDefault(x => x.Ano.NomeReduzido + " - " + x.Nome == pr.ValorText);
                            if (turma != null)
                            {
                                newTurmas.Add(new Questionarios.PerguntaComRespostas.Resposta()
                                {
                                    ID = turma.Id.ToString(),
                                    ValorText = turma.Ano.NomeReduzido + " - " + turma.Nome
                                });
                            }
                        }
                        // Flagged only when the activity had classes and none matched; an activity
                        // with no class answers is not reported.
                        if (q.Value.Any() && !newTurmas.Any())   //Houve alterações de turmas e ficou sem nenhuma
                        {
                            lTurmasSemAtividade.Add(" - " + atv.Nome().Replace(Environment.NewLine, "").Trim());
                        }
                        // Written back after the loop, again because Questionario is being
                        // enumerated.
                        dTurmas[q.Key] = newTurmas;
                    }
                }

                // Student answers are cleared on every copy, whether or not the key existed
                // before.
                atv.Questionario[Proposta.Alunos] = new List<PAAServices.Questionarios.PerguntaComRespostas.Resposta>();

                foreach (var t in dTurmas)
                {
                    atv.Questionario[t.Key] = t.Value;
                }

                lKeysToDelete.ForEach(x => atv.Questionario.Remove(x));

                // Each copy is saved in its own session through Save.
                Save(atv);
            }

            // Each section is added only when it has entries, so with nothing flagged the report
            // is an empty string.
            List<string> resultString = new List<string>();

            if (lTurmasSemAtividade.Any())
            {
                resultString.Add("Atividades para as quais não foi possível associar qualquer turma:");
                resultString.Add("");
                resultString.AddRange(lTurmasSemAtividade);
                resultString.Add("");
                resultString.Add("");
                resultString.Add("");
                resultString.Add("");
            }
            if (lweekendDays.Any())
            {
                resultString.Add("Atividades que não ficaram agendadas para dias úteis:");
                resultString.Add("");
                resultString.AddRange(lweekendDays);
            }

            return string.Join(Environment.NewLine, resultString);
        }

        /// <summary>
        /// Sets Aprovada whatever the current state. The id must belong to a non-deleted activity,
        /// since GetById returns null otherwise.
        /// </summary>
        public static void AprovaAtividade(int idAtividade)
        {
            Atividade a = GetById(idAtividade);
            a.EstadoAtivade = EstadoAtivade.Aprovada;
            Save(a);
        }

        /// <summary>
        /// Marks the activity published without changing its state; the same id requirement as
        /// AprovaAtividade applies.
        /// </summary>
        public static void PublicaAtividade(int idAtividade)
        {
            Atividade a = GetById(idAtividade);
            a.Publicado = true;
            Save(a);
        }

        /// <summary>
        /// Always assigns the new proponent id, but keeps the existing NomeUtilizador when
        /// nomeProponente is null or empty, then saves the passed instance.
        /// </summary>
        public static void UpdateProponente(Atividade atv, int idNovoProponente, string nomeProponente)
        {
            atv.IDUtilizador = idNovoProponente;
            if (!string.IsNullOrEmpty(nomeProponente)){
                atv.NomeUtilizador = nomeProponente;
            }           
           
            Save(atv);
        }
       
    }
}
