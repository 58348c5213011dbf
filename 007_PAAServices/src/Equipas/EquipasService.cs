/*
 * Stores teams in SisoDb, and each method opens its own session. Save inserts when Id is zero and
 * updates otherwise, and Get filters by school year. RestoreEquipasAnoAnterior uses both to copy
 * the previous year's teams into the current year.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PAAServices.Data;
using SisoDb;

namespace PAAServices.Equipas
{
    public class EquipasService
    {
        public static Equipa Save(Equipa a)
        {
            using (ISession session = DB.GetSession())
            {
                if (a.IsNew())
                    session.Insert<Equipa>(a);
                else
                    session.Update<Equipa>(a);
            }
            return a;
        }
        public static List<Equipa> Get(int anoLetivo)
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Equipa>().Where(x => x.AnoLetivo == anoLetivo).ToList();
                return lista.Select(x => x).ToList();
            }
        }

        public static void Delete(Equipa a)
        {
            using (ISession session = DB.GetSession())
            {
                // Deletes by Id only, so the other fields of the given team do not matter.
                session.DeleteByQuery<Equipa>(x => x.Id == a.Id);
            }
        }

        public static void RestoreEquipasAnoAnterior(int anoLetivoCurrente) {

            List<Equipa> equipasAnoAnterior = EquipasService.Get(anoLetivoCurrente - 1);
            List<Equipa> equipasAnoCurrente = EquipasService.Get(anoLetivoCurrente);

            foreach (Equipa t in equipasAnoAnterior)
            {
                // Names are compared ignoring case and surrounding spaces, so last year's " Math "
                // matches this year's "MATH" and is not copied.
                if (!equipasAnoCurrente.FindAll(x => x.Nome.ToUpper().Trim() == t.Nome.ToUpper().Trim()).Any())
                {
               
                    // Setting Id to zero makes Save insert a new row. The previous year's object
                    // is reused, member ids included, so last year's row stays as it was.
                    t.Id = 0;
                    t.AnoLetivo = anoLetivoCurrente;
                    EquipasService.Save(t);
                }
            }
        }
    }
}
