/*
 * Schema step that creates the Licenca table through the shared connection factory, and only when
 * the table does not exist yet.
 */
using MilaLia.Core.Shared;
using System.Data;
using ServiceStack.OrmLite;
using PAAServices.Data.Models;

namespace PAAServices.Data.Updates
{
    public class Update_1
    {

        public static void Run() 
        {
            using (IDbConnection db = Connection.DBFactory.OpenDbConnection())
            {
                db.CreateTableIfNotExists<Models.Licenca>();
            }
        }
    }
}
