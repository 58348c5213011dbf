/*
 * Persists two kinds of data. Cancellation reasons go through sessions from DB.GetSession(), one
 * session per operation. The questionnaires of each school year are stored as one serialized list
 * under a year key through ObjectPressister. Get returns the stored list, or built defaults if
 * none is stored. Update and RecoverLastYearQuestionary both read with Get, change the list and
 * write it back whole with Save.
 */
using SisoDb;
using SisoDb.Sql2005;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Questionarios
{
    public class QuestionarioService
    {
        /// <summary>
        /// Deletes every record whose Id matches. No match deletes nothing.
        /// </summary>
        public static void DeleteMotivoById(int idMotivo)
        {
            using (var s = DB.GetSession())
            {
                s.DeleteByQuery<MotivoCancelamento>(x => x.Id == idMotivo);
            }
        }
        public static MotivoCancelamento GetMotivoById(int id)
        {
            using (var s = DB.GetSession())
            {
                // Returns null when no record has that id.
                return s.Query<MotivoCancelamento>().Where(x => x.Id == id).FirstOrDefault();
            }
        }
        public static List<MotivoCancelamento> GetMotivos(bool all = false)
        {
            using (var s = DB.GetSession())
            {
                // With all = false, every record is loaded and then filtered on Ativo in memory.
                return all ? s.Query<MotivoCancelamento>().ToList() : s.Query<MotivoCancelamento>().ToList().Where(x => x.Ativo).ToList();
            }
        }

        public static void Save(List<MotivoCancelamento> motivos)
        {
            using (var s = DB.GetSession())
            {
                // Each item goes through the single-item Save below, which opens its own session
                // per item.
                motivos.ForEach(x => Save(x));
            }
        }

        public static MotivoCancelamento Save(MotivoCancelamento e)
        {
            using (var s = DB.GetSession())
            {
                // IsNew() chooses between Insert and Update. The method returns the same instance
                // it was given.
                if (e.IsNew())
                {
                    s.Insert(e);
                }
                else
                {
                    s.Update(e);
                }
            }
            return e;
        }

        /// <summary>
        /// One storage key per school year, e.g. Key(5) gives "QuestionariosPAA#5".
        /// </summary>
        public static string Key(int anoLetivo)
        {
            return "QuestionariosPAA#" + anoLetivo;
        }

        public static void Save(List<Questionario> questionarios, int anoLetivo)
        {
            // Replaces the whole stored list for that year with the given one.
            ObjectPressister.SerializeModel(questionarios, Key(anoLetivo));
        }

        /// <summary>
        /// Funcionalidade só para o proposta
        /// Atualizar as outras perguntas que estão associadas a este questionario
        /// </summary>
        /// <param name="questionario"></param>
        /// <param name="anoLetivo"></param>

        public static void Update(Questionario questionario, int anoLetivo)
        {
            // Get returns defaults when nothing is stored yet, so the first Update of a year also
            // stores the other default questionnaires.
            List<Questionario> questionarios = Get(anoLetivo);

            foreach (Pergunta p in questionario.Perguntas)
            {
                foreach (Questionario q in questionarios)
                {
                    // The questionnaire being saved is skipped. Only questions in other
                    // questionnaires whose IDAssociacao equals this question's ID receive its
                    // configuration.
                    if (q.ID != questionario.ID)
                    {
                        List<Pergunta> ps = q.Perguntas.FindAll(x => x.IDAssociacao == p.ID);
                        foreach (Pergunta px in ps)
                        {
                            // This assigns a reference, so linked questions share the same option
                            // list object until the data is serialized. Ativo, Ordem, ToolTip and
                            // ID of the linked question are not copied.
                            px.OpcoesDeResposta = p.OpcoesDeResposta;
                            px.PodeSerApagado = p.PodeSerApagado;
                            px.PodeSerDesativada = p.PodeSerDesativada;
                            px.PodeSerEditadaPosAprovacao = p.PodeSerEditadaPosAprovacao;
                            px.RespostaObrigatoria = p.RespostaObrigatoria;

                            px.RespostasParaAPI = p.RespostasParaAPI;

                            px.Texto = p.Texto;
                            px.TipoDeResposta = p.TipoDeResposta;
                        }
                    }
                }
            }

            // Removes the stored copy with the same ID and appends the new one. Its list position
            // moves to the end, but its Ordem does not change.
            questionarios.RemoveAll(x => x.ID == questionario.ID);

            questionarios.Add(questionario);

            Save(questionarios, anoLetivo);
        }

        public static List<Questionario> Get(int anoLetivo)
        {
            List<Questionario> questionarios =
            ObjectPressister.DeSerializeModel<List<Questionario>>(Key(anoLetivo));

            // The defaults are returned without being saved. They are only persisted once some
            // caller saves them.
            if (questionarios == null)
            {
                questionarios = QuestionarioDefault();
            }

            return questionarios;
        }

        /// <summary>
        /// Four questionnaires with Ordem 1 to 4. Only the proposal and self-assessment
        /// questionnaires get built questions; the two hetero-assessment questionnaires start with
        /// empty question lists.
        /// </summary>
        public static List<Questionario> QuestionarioDefault()
        {
            return new List<Questionario>
                {
                    new Questionario
                    {
                        ID = Proposta.ID,
                        Nome = Proposta.Nome,
                        Perguntas = Proposta.ConfigInovar(),
                        Ordem = 1
                    },
                    new Questionario
                    {
                        ID = AutoAvaliacao.ID,
                        Nome = AutoAvaliacao.Nome,
                        Perguntas = AutoAvaliacao.ConfigInovar(),
                        Ordem = 2
                    },
                    new Questionario
                    {
                        ID = HeteroAvaliacao.ID,
                        Nome = HeteroAvaliacao.Nome,
                        Perguntas = new List<Pergunta>(),
                        Ordem = 3
                    },
                    new Questionario
                    {
                        ID = HeteroAvaliacaoNaoAlunos.ID,
                        Nome=HeteroAvaliacaoNaoAlunos.Nome,
                        Perguntas = new List<Pergunta>(),
                        Ordem = 4
                    },
                };
        }

        /// <summary>
        /// Recupera os questionários do ano letivo anterior para o ano letivo indicado,
        /// passando a pergunta de estrutura (e as perguntas a ela associadas) a ser de opção múltipla.
        /// </summary>
        /// <param name="anoLetivo"></param>
        public static void RecoverLastYearQuestionary(int anoLetivo)
        {

            // Reads the previous year with Get. If that year was never stored, the new year
            // receives the defaults.
            List<Questionario> questionarios = Get(anoLetivo - 1);

            var questionarioDefaultProposta =
                        Proposta.ConfigInovar().FirstOrDefault(x => x.ID == Proposta.Estrutura);

            var questionarioProposta =
                    questionarios.FirstOrDefault(x => x.ID == Proposta.ID);

            if (questionarioProposta != null)
            {
                // Forces the structure question to multiple choice. Other questions are copied
                // unchanged.
                var pergunta =
                    questionarioProposta.Perguntas.FirstOrDefault(x => x.ID == Proposta.Estrutura);
                if (pergunta != null)
                {
                    pergunta.TipoDeResposta = TipoDeResposta.OpcaoMultipla;
                }
            }

            var questionarioAutoAvaliacao =
                   questionarios.FirstOrDefault(x => x.ID == AutoAvaliacao.ID);

            if (questionarioAutoAvaliacao != null)
            {
                // Only the first self-assessment question linked to the structure question is
                // changed.
                var pergunta =
                    questionarioAutoAvaliacao.Perguntas.FirstOrDefault(x => x.IDAssociacao == Proposta.Estrutura);
                if (pergunta != null)
                {
                    pergunta.TipoDeResposta = TipoDeResposta.OpcaoMultipla;
                }
            }

            // Writes under the target year and overwrites anything already stored for it.
            Save(questionarios, anoLetivo);
        }
    }
}
