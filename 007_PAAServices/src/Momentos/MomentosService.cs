/*
 * Stores and reads periods through SisoDb, inserting those with Id 0 and updating the rest.
 */
using SisoDb;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Momentos
{
    public class MomentosService
    {
        public static Momento Save(Momento p)
        {
            using (ISession ses = DB.GetSession())
            {
                if (p.IsNew())
                    ses.Insert(p);
                else
                    ses.Update(p);
            }
            return p;
        }
        public static void Save(List<Momento> lista)
        {
            // Each item goes through Save separately, and each Save opens its own session.
            foreach (var item in lista)
                Save(item);
        }
        public static List<Momento> Get(int anoLetivo)
        {
            using (ISession ses = DB.GetSession())
            {
                // A year with no periods gives an empty list.
                return ses.
                        Query<Momento>().
                        Where(x => x.AnoLetivo == anoLetivo).
                        ToList();
            }
        }
        public static Momento GetById(int id)
        {
            using (ISession ses = DB.GetSession())
            {
                // Returns null when no period has this id, unlike the plan lookups, which return
                // an empty object.
                return ses.
                        Query<Momento>().
                        Where(x => x.Id == id).
                        ToList().
                        FirstOrDefault();
            }
        }
    }
}
