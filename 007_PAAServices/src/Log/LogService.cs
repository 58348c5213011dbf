/*
 * Saves log entries and reads them back by group through SisoDb sessions.
 */
using InovarDal;
using SisoDb;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Log
{
    public class LogService
    {
        public static PAAServices.Log.Log Save(PAAServices.Log.Log a)
        {
            using (ISession ses = DB.GetSession())
            {
                // Id 0 means insert, and any other Id updates the stored entry.
                if (a.IsNew())
                    ses.Insert(a);
                else
                    ses.Update(a);
            }
            return a;
        }
        public static List<PAAServices.Log.Log> GetByGroup(List<string> group)
        {
            using (ISession ses = DB.GetSession())
            {
                // Every stored entry is loaded and filtered in memory. An entry is kept when its
                // GroupId is in the list, so an empty list returns nothing.
                return ses.
                        Query<PAAServices.Log.Log>().
                        ToList().
                        Select(x => { return x; }).
                        ToList().
                        Where(x => group.Contains(x.GroupId)).
                        ToList();
            }
        }
    }
}
