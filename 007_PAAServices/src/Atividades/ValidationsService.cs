/*
 * Counts the pending work for a school year from AtividadeService data: proposals awaiting
 * approval, proposals awaiting publication and activities awaiting evaluation. TemDadosValidacoes
 * combines the three counts and fetches the data separately for each one.
 */
using PAAServices.Atividades;
using PAAServices.Data.Models;
using SisoDb.Linq;
using System;
using System.Linq;

namespace PAAServices.Atividades
{
    public class ValidationsService
    {
        public static int ExistePropostasPorAprovar(int anoLetivo)
        {
            var con = AtividadeService.GetAllData(anoLetivo, false);
            // Only Submetida and Validada are counted; SubmetidaSegundaVia and every other state
            // are left out.
            return con.Where(x => (x.EstadoAtivade == EstadoAtivade.Submetida || x.EstadoAtivade == EstadoAtivade.Validada) && !x.Deleted).Count();
        }

        public static int ExistePropostasPorPublicar(int anoLetivo)
        {
            var con = AtividadeService.GetAllData(anoLetivo, false);
            // What remains is any activity that is not in Processamento, not deleted and not
            // published, cancelled states included. For example, from five activities with one in
            // Processamento, one deleted and one published, the count is two.
            con.RemoveAll(x => x.EstadoAtivade == EstadoAtivade.Processamento);
            con.RemoveAll(x => x.Deleted == true);
            con.RemoveAll(x => x.Publicado == true);
            return con.Count();            
        }

        public static int ExisteAtividadesPorAvaliar(int anoLetivo)
        {
            return AtividadeService.CheckDataToBeEvaluated(anoLetivo).Count();
        }

        public static bool TemDadosValidacoes(int anoLetivo)
        {
            var pAprovar = ExistePropostasPorAprovar(anoLetivo);
            var pPublicar = ExistePropostasPorPublicar(anoLetivo);
            var pAvaliar = ExisteAtividadesPorAvaliar(anoLetivo);

            // True as soon as any one of the three counts is positive.
            return pAprovar > 0 || pPublicar > 0 || pAvaliar > 0;
        }
    }
}
