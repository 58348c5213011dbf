using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    /// <summary>
    /// Runs SQL on SQL Server through System.Data.SqlClient: Q reads a table, X runs a statement.
    /// X also takes one parameter and then an array of more; EmptyParam stands for "no parameter".
    /// </summary>
    public static partial class SQL
    {
        /// <summary>No parameter: skipped by Q and X.</summary>
        public static SqlParameter EmptyParam => null;

        /// <summary>The connection string named after the database in the running program's config; null when it has none.</summary>
        public static string GetConnectionString(BdItem bd)
        {
            string set;
            lock (connectionStrings)
                if (connectionStrings.TryGetValue(bd, out set)) return set;
            var setting = ConfigurationManager.ConnectionStrings[bd.ToString()];
            return setting?.ConnectionString;
        }

        public static SqlParameter Parameter(string name, object value)
        {
            return new SqlParameter(ParameterName(name), value ?? DBNull.Value);
        }

        /// <summary>Runs the query on the connection string; also callable on the string itself (connectionString.Q(sql, ...)).</summary>
        public static DataTable Q(this string connectionString, string sql, params SqlParameter[] parameters)
        {
            var table = new DataTable();
            Run(connectionString, sql, parameters, command =>
            {
                using (var adapter = new SqlDataAdapter(command))
                    adapter.Fill(table);
                return 0;
            });
            return table;
        }

        public static DataTable Q(BdItem bd, string sql, params SqlParameter[] parameters)
        {
            return Q(RequireConnectionString(bd), sql, parameters);
        }

        /// <summary>Runs a statement; the number of rows it affected.</summary>
        public static int X(string connectionString, string sql, params SqlParameter[] parameters)
        {
            return Run(connectionString, sql, parameters, command => command.ExecuteNonQuery());
        }

        public static int X(string connectionString, string sql, SqlParameter parameter, params SqlParameter[] parameters)
        {
            return X(connectionString, sql, Join(parameter, parameters));
        }

        public static int X(BdItem bd, string sql, params SqlParameter[] parameters)
        {
            return X(RequireConnectionString(bd), sql, parameters);
        }

        private static string ParameterName(string name)
        {
            return name != null && !name.StartsWith("@") ? "@" + name : name;
        }

        private static SqlParameter[] Join(SqlParameter first, SqlParameter[] rest)
        {
            var all = new List<SqlParameter> { first };
            if (rest != null) all.AddRange(rest);
            return all.ToArray();
        }

        private static string RequireConnectionString(BdItem bd)
        {
            var connectionString = GetConnectionString(bd);
            if (connectionString == null)
                throw new ConfigurationErrorsException("No connection string named '" + bd + "' in the configuration.");
            return connectionString;
        }

        private static T Run<T>(string connectionString, string sql, SqlParameter[] parameters, Func<SqlCommand, T> action, int? timeout = null)
        {
            using (var connection = new SqlConnection(connectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                if (timeout.HasValue) command.CommandTimeout = timeout.Value;
                if (parameters != null)
                    foreach (var p in parameters)
                        if (p != null) command.Parameters.Add(p);
                try
                {
                    connection.Open();
                    return action(command);
                }
                finally
                {
                    // Frees the callers' parameters, which they may pass again to another call.
                    command.Parameters.Clear();
                }
            }
        }
    }
}
