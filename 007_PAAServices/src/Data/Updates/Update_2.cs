/*
 * Schema step that opens a connection from the shared factory and creates the KeyWordUtilizador
 * table when it is missing.
 */
using MilaLia.Core.Shared;
using System.Data;
using ServiceStack.OrmLite;
using PAAServices.Data.Models;

namespace PAAServices.Data.Updates
{
    public class Update_2
    {

     


        public static void Run()
        {
            using (IDbConnection db = Connection.DBFactory.OpenDbConnection())
            {
                db.CreateTableIfNotExists<KeyWordUtilizador>();
            }

        }
    }
}
