/*
 * Holds one OrmLite connection factory, shared by the whole program and built once when the class
 * is first used, from the aaPAA connection string and the SQL Server dialect.
 */
using System;
using ServiceStack.OrmLite;
using MilaLia.Core;
using MilaLia.Core.Shared;

namespace PAAServices.Data
{
    public class Connection
    {
        public Connection() { }

        public static OrmLiteConnectionFactory DBFactory =
        new OrmLiteConnectionFactory(
        (SQL.GetConnectionString(BdItem.aaPAA)), //Connection String
        SqlServerDialect.Provider); //SQL Server ORMLite Dialect
    }

}
