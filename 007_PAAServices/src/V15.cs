/*
 * Works on the plan with AnoLetivo 2017 and its multi-year (Plurianual) activities that are not
 * yet Avaliada. From each such activity it strips every questionnaire answer whose key is not a
 * question of the 2017 Proposta questionnaire, then saves it. If there is no 2017 plan the step
 * does nothing.
 */
using System.Collections.Generic;
using System.Linq;
using PAAServices.PlanosAnuais;
using PAAServices.Atividades;
using PAAServices.Questionarios;

namespace PAAServices
{
    class V15 : UpdateBase
    {
        protected override string Description
        {
            get { return "Apaga avaliações de plurianuais 2017-2018."; }
        }

        protected override int VersionNumber
        {
            get { return 15; }
        }

        protected override void Run()
        {
            var plano = PlanoAnualService.Get().Where(x => x.AnoLetivo == 2017).FirstOrDefault();

            if (plano == null)
                return;
            
            var atividades = AtividadeService.Get(plano.Id);

            atividades.RemoveAll(x => !x.Plurianual);

            var campos = QuestionarioService.Get(2017).FirstOrDefault(x => x.ID == Proposta.ID).Perguntas.Select(x => x.ID);

            foreach (var atividade in atividades)
            {
                if (atividade.EstadoAtivade != EstadoAtivade.Avaliada)
                {
                    // ToList copies the keys before removal, because removing from the dictionary
                    // while enumerating its own key collection would throw.
                    atividade.Questionario.Keys.Except(campos).ToList().ForEach(x => atividade.Questionario.Remove(x));

                    AtividadeService.Save(atividade);
                }
            }
        }
    }
}
