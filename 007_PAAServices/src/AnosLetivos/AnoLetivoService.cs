/*
 * Saves a school year only when no row with the same year number exists, and lists the stored
 * years after 2013.
 */
using MilaLia.Core;
using System.Collections.Generic;
using System.ServiceModel;
using System.Linq;
using PAAServices.Anos;
using InovarDal.DALIDENT;
namespace PAAServices.AnosLetivos
{
    public class AnoLetivoService
    {
        public static AnoLetivo Save(AnoLetivo a, string userName)
        {
            // Looks up by year number; if a row is found, its key is written back into a and the
            // stored row is left unchanged.
            var already = new AnoLectivo(AnoLectivo.Columns.Ano, a.AnoLetivoInteiro);
            if(!already.IsNew)
            {
                a.ID = already.Pk_AnoLectivo;
                return a;
            }

            var novo = new AnoLectivo(a.ID);
            novo.Ano = a.AnoLetivoInteiro;
            novo.AnoLectivoX = a.AnoLetivoTexto;
            // Every new row gets Fk_Escola 1.
            novo.Fk_Escola = 1;
            novo.Save();

            a.ID = novo.Pk_AnoLectivo;
            return a;
        }

        public static List<AnoLetivo> Get()
        {
            // All rows are loaded and the year filter runs in memory; 2013 itself is excluded and
            // 2014 is kept.
            var anos = InovarDal.DALIDENT.DALIDENTShared.DB.Select()
                        .From(AnoLectivo.Schema)
                        .ExecuteAsCollection<AnoLectivoCollection>()
                        .Where(x => x.Ano > 2013)
                        .Select(x => new AnoLetivo() { ID = x.Pk_AnoLectivo, AnoLetivoInteiro = x.Ano, AnoLetivoTexto = x.AnoLectivoX, Ativo = x.Activo })
                        .ToList();
            return anos;
        }
    }
}
