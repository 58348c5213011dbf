/*
 * Schema step that creates the ImageActivity table through the shared connection factory when that
 * table does not exist yet.
 */
using MilaLia.Core.Shared;
using System.Data;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;

namespace PAAServices.Data.Updates
{
    public class Update_3
    {

        public static void Run()
        {

            using (IDbConnection db = Connection.DBFactory.OpenDbConnection())
            {

                db.CreateTableIfNotExists<ImageActivity>();

            }


        }
    }
}
