/*
 * Stores and reads StudentResponse records, opening one DB session per call. Lookups match on
 * Processo and activity. The counting method loads every matching record before counting them.
 */
using SisoDb.Linq;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Atividades
{
    public class StudentResponseService
    {
        public static StudentResponse Save(StudentResponse a)
        {
            using (var session = DB.GetSession())
            {
                if (a.IsNew())
                    session.Insert(a);
                else
                    session.Update(a);
            }
            return a; 
        }

        //A ideia será a pessoa apenas conseguir dar a resposta, caso não exista, automaticamente, à atividade associada
        public static StudentResponse Get(string processo, int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<StudentResponse>().Where(x => x.Processo == processo && x.IdAtividade == idAtiv).ToList();

                // With no match, returns a blank record whose Processo is empty and IdAtividade is
                // 0. Callers must set both before Save, or this lookup will not find the saved
                // record again.
                if (avals.Count() == 0)
                    return new StudentResponse();

                return avals.First();
            }
        }

        public static int GetResponseNumber(int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                // Counts in memory after loading all of the activity's responses; the result is
                // zero when none exist.
                return session.Query<StudentResponse>().Where(x => x.IdAtividade == idAtiv).ToList().Count();
            }
        }

        public static List<StudentResponse> GetActivityResponses(int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<StudentResponse>().Where(x => x.IdAtividade == idAtiv).ToList();

                // Gives an empty list when the activity has no responses.
                return avals.Select(x => x).ToList();
            }
        }
    }
}
