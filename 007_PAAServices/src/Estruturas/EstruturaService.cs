/*
 * Stores structures in SisoDb with soft deletion: Delete only marks a row, and Get, the yearly Get
 * and Hash drop marked rows after loading them and sort by Ordem. VerificaEstruturaEmUso looks
 * through the questionnaires of the same year's activities that are not deleted.
 * RecoverEstruturasAnoAnterior copies and logs the previous year's structures that are missing,
 * then saves the whole current list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SisoDb;
using PAAServices.Questionarios;
using MilaLia.Core.Extensions;
using PAAServices.Log;

namespace PAAServices.Estruturas
{
    public class EstruturaService
    {
        public static void Save(List<Estrutura> lista)
        {
            using (ISession session = DB.GetSession())
            {
                // Each item is saved through Save(Estrutura), which opens its own session, so the
                // session opened here is not used by the loop.
                lista.ForEach(x => Save(x));
            }
        }
        public static Estrutura Save(Estrutura e)
        {
            using (ISession session = DB.GetSession())
            {
                if (e.IsNew())
                    session.Insert<Estrutura>(e);
                else
                    session.Update<Estrutura>(e);
            }
            return e;
        }
        public static List<Estrutura> Get() 
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Estrutura>().ToList();
                var enumerable = lista.Where(x => !x.Deleted);
                return enumerable.Select(x => x).OrderBy(t => t.Ordem).ToList();
            }
        }

        public static List<Estrutura> Get(int anoLetivo)
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Estrutura>().Where(x=> x.AnoLetivo == anoLetivo).ToList();
                var enumerable = lista.Where(x => !x.Deleted);
                return enumerable.Select(x => x).OrderBy(t => t.Ordem).ToList();
            }
        }

        public static Estrutura GetById(int id) 
        {
            using (ISession session = DB.GetSession())
            {
                // Loads by Id without the Deleted filter, so a soft-deleted structure is still
                // returned.
                return session.GetById<Estrutura>(id);
            }
        }

        public static Dictionary<int, Estrutura> Hash(int anoLetivo) 
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Estrutura>().Where(x => x.AnoLetivo == anoLetivo).OrderBy(t => t.Ordem).ToList();
                // Deleted rows are dropped after the sort. ToDictionary throws if two stored rows
                // share an Id.
                return lista.Where(x => !x.Deleted).ToDictionary(k => k.Id, v => v);
            }
        }
      
        public static bool VerificaEstruturaEmUso(Estrutura est) 
        {
            using (ISession session = DB.GetSession())
            {
                // Keeps activities of the same year that are not deleted, takes their
                // questionnaire entries under Proposta.Estrutura, and matches the string ID
                // against the structure Id; for example, Id 7 matches an entry whose ID is "7".
                return session.Query<Atividades.Atividade>().Where(x => x.AnoLetivo==est.AnoLetivo  && x.Deleted == false).ToList().SelectMany(x => x.Questionario).ToList().Where(x => x.Key == Proposta.Estrutura).SelectMany(x => x.Value).ToList().Where(x => x.ID == Convert.ToString(est.Id)).Count() > 0;
            }
        }

        public static void Delete(Estrutura e,string user)
        {
          
            // A soft delete: the row stays stored, and only the Get and Hash methods leave it out.
            e.Deleted = true;
            e.DeletedBy=user;
            Save(e);
        }

        public static void RecoverEstruturasAnoAnterior(int anoletivo, string actionLogId, string userName) {

            List<Estrutura> estruturas = EstruturaService.Get(anoletivo);
            List<Estrutura> estruturasAnoAnterior = EstruturaService.Get(anoletivo-1);
            List<Estrutura> listAux = new List<Estrutura>();

            foreach (Estrutura et in estruturasAnoAnterior)
            {
                // Matching is by exact name, so last year's "Artes" is copied only when this year
                // has no structure named exactly "Artes".
                if (estruturas.Find(x => x.Nome == et.Nome) == null)
                {
                    et.AnoLetivo = anoletivo;
                    // Zero makes the final Save insert a new row, and the reused object keeps its
                    // Ordem, Historico and owner ids.
                    et.Id = 0;
                    LogService.Save(new PAAServices.Log.Log(actionLogId, DateTime.Now, userName, "Estrutura '" + et.Nome + "' recuperada a " + MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(DateTime.Now.Date) + " por " + userName));
                    listAux.Add(et);
                }
            }
            estruturas.AddRange(listAux);
            
            // Every current structure is saved again together with the copies, so the existing
            // rows are updated as well.
            EstruturaService.Save(estruturas);
        }
    }
}
