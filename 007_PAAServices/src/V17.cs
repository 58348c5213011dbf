/*
 * Switches the Estrutura question of the Proposta questionnaire to multiple-choice answers for
 * every plan whose AnoLetivo is after 2017. Each year's questionnaire list is loaded, edited in
 * place and saved whole. Years missing the Proposta questionnaire or its Estrutura question are
 * skipped. If no such plan exists nothing is done, and any exception ends the step silently.
 */
using System.Linq;
using MilaLia.Core;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;

namespace PAAServices
{
    internal class V17 : UpdateBase
    {
        protected override string Description
        {
            get { return "Altera tipo de resposta da pergunta de Estrutura para multiplas respostas."; }
        }

        protected override int VersionNumber
        {
            get { return 17; }
        }

        protected override void Run()
        {
            try
            {
                var planos = PlanoAnualService.Get().Where(x=> x.AnoLetivo > 2017).ToList();

                if (!planos.Any())
                    return;

                var pergunta = QuestionarioService.QuestionarioDefault().FirstOrDefault(x => x.ID == Proposta.ID)
                    .Perguntas.FirstOrDefault(x => x.ID == Proposta.Estrutura);


                foreach (var plano in planos)
                {
                    var questionarios = QuestionarioService.Get(plano.AnoLetivo);
                    var questionario = questionarios.FirstOrDefault(x => x.ID == Proposta.ID);

                    if (questionario == null)
                        continue;

                    var pergunta2 = questionario.Perguntas.FirstOrDefault(x => x.ID == Proposta.Estrutura);

                    if (pergunta2 == null)
                        continue;

                    // Only the answer type changes; the ID, options and other settings of the
                    // year's question stay as they were.
                    pergunta2.TipoDeResposta = TipoDeResposta.OpcaoMultipla;

                    QuestionarioService.Save(questionarios, plano.AnoLetivo);
                }
            }
            catch
            {
            }
        }
    }
}
