/*
 * Adds the default PublicoAlvoUtilizadores question to the Proposta questionnaire of each plan's
 * year, taking the question from QuestionarioService.QuestionarioDefault. Whenever it adds the
 * question, it also appends a HeteroAvaliacaoNaoAlunos questionnaire group if that year lacks one.
 * It then saves that year's questionnaire list.
 */
using System.Collections.Generic;
using System.Linq;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;

namespace PAAServices
{
    internal class V14 : UpdateBase
    {
        protected override string Description
        {
            get { return "Adiciona pergunta para publico-alvo docente e não docente ."; }
        }

        protected override int VersionNumber
        {
            get { return 14; }
        }

        protected override void Run()
        {
            var planos = PlanoAnualService.Get();

            var pergunta = QuestionarioService.QuestionarioDefault().First(x => x.ID == Proposta.ID)
                        .Perguntas.First(f => f.ID == Proposta.PublicoAlvoUtilizadores);

            // One group object, with no questions and Ordem 4, is built once and added to every
            // year that needs it. Those years therefore hold the same instance during this run.
            var grupo = new Questionario
            {
                ID = HeteroAvaliacaoNaoAlunos.ID,
                Nome = HeteroAvaliacaoNaoAlunos.Nome,
                Perguntas = new List<Pergunta>(),
                Ordem = 4
            };

            foreach (var plano in planos)
            {
                var questionario = QuestionarioService.Get(plano.AnoLetivo);

                var questionarioProposta = questionario.Find(x => x.ID == Proposta.ID);

                var perguntas = questionarioProposta.Perguntas;

                var ids = perguntas.Select(x => x.ID).ToList();

                // Years that already contain the question are skipped entirely and not saved, so
                // running the step again adds nothing.
                if (!ids.Contains(pergunta.ID))
                {
                    perguntas.Add(pergunta);

                    if (questionario.Find(x => x.ID == HeteroAvaliacaoNaoAlunos.ID) == null)
                    {
                        questionario.Add(grupo);
                    }

                    QuestionarioService.Save(questionario, plano.AnoLetivo);
                }
            }
        }
    }
}
