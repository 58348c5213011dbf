// Stand-in for ServiceStack.OrmLite's command helpers: the dialect of a connection, commands and their parameters.
using System;
using System.Collections.Generic;
using System.Data;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteUtils
    {
        /// <summary>The dialect the connection was opened with; plain connections take OrmLiteConfig's.</summary>
        public static IOrmLiteDialectProvider GetDialectProvider(this IDbConnection db) =>
            (db as OrmLiteConnection)?.DialectProvider ?? OrmLiteConfig.DialectProvider;

        public static IDbCommand CreateCommand(this IDbConnection db, string sql, IEnumerable<KeyValuePair<string, object>> args = null)
        {
            var cmd = db.CreateCommand();
            cmd.CommandText = sql;
            if (args != null)
                foreach (var p in args) cmd.AddParam(p.Key, p.Value);
            return cmd;
        }

        /// <summary>Runs filter on a new command of the connection.</summary>
        public static T Exec<T>(this IDbConnection db, Func<IDbCommand, T> filter)
        {
            using (var cmd = db.CreateCommand())
                return filter(cmd);
        }

        public static IDbDataParameter AddParam(this IDbCommand cmd, string name, object value)
        {
            var p = cmd.CreateParameter();
            p.ParameterName = name;
            p.Value = value ?? DBNull.Value;
            cmd.Parameters.Add(p);
            return p;
        }
    }
}
