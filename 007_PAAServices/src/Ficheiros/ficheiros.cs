/*
 * Stores and loads files that have a name, a description and byte content, mapping between the
 * Ficheiro class and the Data.Models.Ficheiro model through OrmLite. Each method opens and
 * disposes its own connection.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ServiceStack.OrmLite;

namespace PAAServices.Ficheiros
{
    public class Ficheiro
    {
        public int ID { get; set; }
        public string Nome { get; set; }
        public byte[] Conteudo { get; set; }
        public string Descricao { get; set; }
    }

    public class FicheiroService
    {
        /// <summary>
        /// Copies o into a model and saves it, then writes the model's ID back onto o and returns
        /// that same instance, so the caller sees the ID left after saving.
        /// </summary>
        public static Ficheiro Save(Ficheiro o)
        {
            using (IDbConnection db = PAAServices.Data.Connection.DBFactory.OpenDbConnection())
            {
                Data.Models.Ficheiro m_o = new Data.Models.Ficheiro()
                {
                    ID = o.ID,
                    Nome = o.Nome,
                    Conteudo = o.Conteudo,
                    Descricao = o.Descricao,
                };
                PAAServices.Data.Models.ExtensionMethods.Save<PAAServices.Data.Models.Ficheiro>(db, m_o);
                o.ID = m_o.ID;
            }
            return o;
        }

        /// <summary>
        /// The stored files with these IDs, in the order given; an ID with no file is skipped.
        /// </summary>
        public static List<Ficheiro> Get(List<int> ids)
        {
            var l = new List<Ficheiro>();
            using (IDbConnection db = PAAServices.Data.Connection.DBFactory.OpenDbConnection())
            {
                // Runs one query per ID on a single connection; a repeated ID yields the file
                // twice, and an empty list gives an empty result.
                foreach (var id in ids)
                {
                    var m_o = db.Select<PAAServices.Data.Models.Ficheiro>(x => x.ID == id).FirstOrDefault();
                    if (m_o != null)
                        l.Add(new Ficheiro { ID = m_o.ID, Nome = m_o.Nome, Conteudo = m_o.Conteudo, Descricao = m_o.Descricao });
                }
            }
            return l;
        }

        public static void Delete(int id)
        {
            using (IDbConnection db = PAAServices.Data.Connection.DBFactory.OpenDbConnection())
            {
                // Removes the row whose primary key is id.
                db.DeleteById<PAAServices.Data.Models.Ficheiro>(id);
            }
        }
    }
}
