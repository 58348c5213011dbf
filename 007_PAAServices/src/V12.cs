/*
 * Converts cancelled activities into the cancelled form of their workflow state, for every plan's
 * school year. Plans come from a DB session only to supply AnoLetivo. Activities are loaded with
 * AtividadeService.GetAllData(year, false), and each cancelled one is saved back through
 * AtividadeService.Save.
 */
using System.Linq;
using PAAServices.Atividades;
using PAAServices.PlanosAnuais;

namespace PAAServices
{
    class V12 : UpdateBase
    {
        protected override string Description
        {
            get { return "Migrar canceladas."; }
        }

        protected override int VersionNumber
        {
            get { return 12; }
        }

        protected override void Run()
        {
            using (var s = DB.GetSession())
            {
                var planos = s.Query<PlanoAnual>().ToList().Select(x => x).ToList();

                foreach(var plano in planos)
                {
                    foreach (var atividade in AtividadeService.GetAllData(plano.AnoLetivo, false))
                    {
                        if (!atividade.Cancelado)
                        {
                            continue;
                        }

                        // The three checks run in sequence but cannot chain: a Submetida activity
                        // becomes CanceladaSubmetida, which no later check matches. Any other
                        // state, such as Avaliada, is kept unchanged, yet the activity is still
                        // saved.
                        if (atividade.EstadoAtivade == EstadoAtivade.Submetida)
                        {
                            atividade.EstadoAtivade = EstadoAtivade.CanceladaSubmetida;
                        }

                        if (atividade.EstadoAtivade == EstadoAtivade.Validada)
                        {
                            atividade.EstadoAtivade = EstadoAtivade.CanceladaValidada;
                        }

                        if (atividade.EstadoAtivade == EstadoAtivade.Aprovada)
                        {
                            atividade.EstadoAtivade = EstadoAtivade.CanceladaAprovada;
                        }

                        AtividadeService.Save(atividade);
                    }
                }
            }
        }
    }
}
