/*
 * Overwrites the answer options of the CategoriaModalidade question in each plan year's Proposta
 * questionnaire with a fixed list of fifteen options. The plans are read through a DB session only
 * to learn their AnoLetivo values. The questionnaires are read and written through
 * QuestionarioService, with one Update call per plan.
 */
using System.Collections.Generic;
using System.Linq;
using MembershipRolesProfiles.MembershipRolesProfilesBLL;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;

namespace PAAServices
{
    class V11 : UpdateBase
    {
        protected override string Description
        {
            get { return "Migrar questionarios."; }
        }

        protected override int VersionNumber
        {
            get { return 11; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
            {
                var planos = s.Query<PlanoAnual>().ToList().Select(x => x).ToList();

                // Each string becomes both the ID and the Valor of its option, so the stored
                // option IDs equal the visible labels.
                var naturezasopcoes = new[]
                            {
                                "Exposição/Mostra",
                                "Conferência/Palestra/Debate",
                                "Formação de pessoal docente",
                                "Formação de pessoal não docente",
                                "Projeto/clube interno",
                                "Projeto em parceria com entidade externa",
                                "Dia/Semana da escola/agrupamento",
                                "Visita de estudo",
                                "Concurso",
                                "Avaliação interna",
                                "Eco-escolas",
                                "Projeto de educação para a saúde (PES)",
                                "Atividade desportiva",
                                "Convívio/Comemoração",
                                "Outro"
                            };

                foreach (var plano in planos)
                {
                    // Get returns all questionnaires for the year, and Find picks the one with
                    // Proposta.ID. Its question list is then edited in place before the update
                    // below.
                    var questionario = QuestionarioService.Get(plano.AnoLetivo).Find(x => x.ID == Proposta.ID);
                    var pergunta = questionario.Perguntas.Find(x => x.ID == Proposta.CategoriaModalidade);

                    var listaopcoesderesposta = new List<OpcaoResposta>();

                    foreach (var resposta in naturezasopcoes)
                    {
                        listaopcoesderesposta.Add(new OpcaoResposta { Ativo = true, ID = resposta, PodeAlterar = false, Valor = resposta });
                    }

                    // The whole option list is replaced, not merged, so any options the year had
                    // before are dropped. Every new option is active and has PodeAlterar set to
                    // false.
                    pergunta.OpcoesDeResposta = listaopcoesderesposta;

                    QuestionarioService.Update(questionario, plano.AnoLetivo);
                }
            }
        }
    }
}
