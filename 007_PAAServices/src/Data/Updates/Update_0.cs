/*
 * Schema step that opens a connection from the shared factory and creates the Ficheiro and Logo
 * tables when they are missing. Tables that already exist are left as they are.
 */
using MilaLia.Core.Shared;
using System.Data;
using ServiceStack.OrmLite;
using PAAServices.Data.Models;

namespace PAAServices.Data.Updates
{
    public class Update_0
    {

     
        public static void Run()
        {
            using (IDbConnection db = Connection.DBFactory.OpenDbConnection())
            {
                db.CreateTableIfNotExists<Ficheiro>();
                db.CreateTableIfNotExists<Logo>();
            }
        }
    }
}
