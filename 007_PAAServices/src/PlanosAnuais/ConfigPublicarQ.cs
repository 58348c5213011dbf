/*
 * Keeps one list of question ids per plan and loads or saves it. Get returns the first row for the
 * plan, or null when there is none. Save inserts when Id is 0, otherwise updates, and returns the
 * same object it was given.
 */
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.PlanosAnuais
{
    public class ConfigPublicarQ
    {
        public int Id { get; set; }

        public int PlanoId { get; set; }

        public List<string> ListaPerguntasId { get; set; }

        /// <summary>
        /// The list starts empty so a new config can be filled without a null check.
        /// </summary>
        public ConfigPublicarQ()
        {
            ListaPerguntasId = new List<string>();
        }

        public bool IsNew()
        {
            return Id == 0;
        }
    }

    public class ConfigPublicarQService
    {
        public static ConfigPublicarQ Get(int planoId)
        {
            using (var db = DB.GetSession())
            {
                return db.Query<ConfigPublicarQ>().Where(x => x.PlanoId == planoId).ToList().FirstOrDefault();
            }
        }

        public static ConfigPublicarQ Save(ConfigPublicarQ configPub)
        {
            using (var db = DB.GetSession())
            {
                // Id 0 means no row exists yet, so insert; any other Id updates the matching row.
                if (configPub.IsNew()){
                    db.Insert<ConfigPublicarQ>(configPub);
                }
                else {
                    db.Update<ConfigPublicarQ>(configPub);
                }

                return configPub;
            }
        }
    }
}
