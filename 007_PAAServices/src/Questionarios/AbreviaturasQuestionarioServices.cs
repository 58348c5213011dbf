/*
 * Stores question abbreviations through SisoDb sessions. Save inserts or updates each item
 * depending on whether its Id is still zero, and HashAbreviaturas loads every stored item into a
 * dictionary keyed by IdQuestao.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SisoDb;

namespace PAAServices.Questionarios
{
    public class AbreviaturasQuestionario
    {
        /// <summary>
        /// Id base de dados
        /// </summary>
        public int Id { get; set; }
        public string IdQuestao { get; set; }
        public string Designacao { get; set; }

        public bool IsNew()
        {
            return Id == 0;
        }
    }


    public class AbreviaturasQuestionarioServices
    {

        /// <summary>
        /// Save
        /// </summary>
        public static List<Questionarios.AbreviaturasQuestionario> Save(List<Questionarios.AbreviaturasQuestionario> lista)
        {
            using (ISession session = DB.GetSession())
            {
                foreach (Questionarios.AbreviaturasQuestionario p in lista)
                {
                    // An Id of 0 sends the item to Insert; any other value sends it to Update.
                    if (p.IsNew() == true)
                    {
                        session.Insert(p);
                    }
                    else
                    {
                        session.Update(p);
                    }
                }
            }
            return lista;
        }

        public static Dictionary<String, AbreviaturasQuestionario> HashAbreviaturas()
        {
            using (ISession session = DB.GetSession())
            {
                // ToDictionary throws if two stored rows share an IdQuestao, or if one has a null
                // IdQuestao. For example, two rows with IdQuestao "q1" make the whole call fail.
                return session.Query<AbreviaturasQuestionario>().ToList().ToDictionary(k => k.IdQuestao, v => v);
            }
        }
    }
}
