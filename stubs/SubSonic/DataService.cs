// Stand-in for SubSonic 2.x's DataService and DataProvider: providers by name, each holding the connection string
// of that name from the running program's config, the table schemas the records register, and the ADO.NET calls
// (System.Data.SqlClient) that every query goes through.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace SubSonic
{
    public enum TableType { Table, View }

    /// <summary>
    /// DataProvider here is a concrete class that always talks to SQL Server through
    /// System.Data.SqlClient; in SubSonic it is an abstract base with a subclass for each kind of
    /// database.
    /// </summary>
    public class DataProvider
    {
        private string connectionString;
        private readonly Dictionary<string, TableSchema.Table> schemas = new Dictionary<string, TableSchema.Table>(StringComparer.OrdinalIgnoreCase);

        internal DataProvider(string name) { Name = name; }

        public string Name { get; }

        /// <summary>The connection string named like the provider in the program's config, read on first use.</summary>
        public string DefaultConnectionString
        {
            get
            {
                if (connectionString == null)
                {
                    // The connection string is looked up by the provider's own name; in SubSonic
                    // the provider's config entry names it with its connectionStringName
                    // attribute.
                    var setting = ConfigurationManager.ConnectionStrings[Name];
                    if (setting == null)
                        throw new ConfigurationErrorsException("No connection string named '" + Name + "' in the program's config.");
                    connectionString = setting.ConnectionString;
                }
                return connectionString;
            }
        }

        public void SetDefaultConnectionString(string connectionString) { this.connectionString = connectionString; }

        public void AddSchema(string tableName, TableSchema.Table schema)
        {
            lock (schemas) schemas[tableName] = schema;
        }

        internal TableSchema.Table GetTableSchema(string tableName)
        {
            lock (schemas) return schemas.TryGetValue(tableName, out var t) ? t : null;
        }

        private SqlCommand BuildCommand(QueryCommand qry, SqlConnection conn)
        {
            var cmd = conn.CreateCommand();
            cmd.CommandText = qry.CommandSql;
            cmd.CommandType = qry.CommandType;
            if (qry.CommandTimeout > 0) cmd.CommandTimeout = qry.CommandTimeout;
            foreach (var p in qry.Parameters)
            {
                var sp = cmd.CreateParameter();
                sp.ParameterName = p.ParameterName;
                sp.Value = p.ParameterValue ?? DBNull.Value;
                if (p.DataType.HasValue) sp.DbType = p.DataType.Value;
                sp.Direction = p.Mode;
                if (p.Size > 0) sp.Size = p.Size;
                if (p.Scale.HasValue) sp.Scale = (byte)p.Scale.Value;
                if (p.Precision.HasValue) sp.Precision = (byte)p.Precision.Value;
                cmd.Parameters.Add(sp);
            }
            return cmd;
        }

        private static void ReadOutputs(QueryCommand qry, SqlCommand cmd)
        {
            foreach (var p in qry.Parameters)
                if (p.Mode != ParameterDirection.Input)
                    p.ParameterValue = cmd.Parameters[p.ParameterName].Value;
        }

        /// <summary>A reader that closes its connection when closed.</summary>
        internal IDataReader GetReader(QueryCommand qry)
        {
            var conn = new SqlConnection(DefaultConnectionString);
            try
            {
                conn.Open();
                return BuildCommand(qry, conn).ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch
            {
                conn.Dispose();
                throw;
            }
        }

        internal DataSet GetDataSet(QueryCommand qry)
        {
            using (var conn = new SqlConnection(DefaultConnectionString))
            using (var cmd = BuildCommand(qry, conn))
            using (var da = new SqlDataAdapter(cmd))
            {
                var ds = new DataSet();
                da.Fill(ds);
                ReadOutputs(qry, cmd);
                return ds;
            }
        }

        internal object ExecuteScalar(QueryCommand qry)
        {
            using (var conn = new SqlConnection(DefaultConnectionString))
            using (var cmd = BuildCommand(qry, conn))
            {
                conn.Open();
                var v = cmd.ExecuteScalar();
                ReadOutputs(qry, cmd);
                return v;
            }
        }

        internal int ExecuteQuery(QueryCommand qry)
        {
            using (var conn = new SqlConnection(DefaultConnectionString))
            using (var cmd = BuildCommand(qry, conn))
            {
                conn.Open();
                var n = cmd.ExecuteNonQuery();
                ReadOutputs(qry, cmd);
                return n;
            }
        }
    }

    /// <summary>The providers by name (case-insensitive), created on first use.</summary>
    public class DataProviderCollection
    {
        private readonly Dictionary<string, DataProvider> providers = new Dictionary<string, DataProvider>(StringComparer.OrdinalIgnoreCase);

        public DataProvider this[string name]
        {
            get
            {
                // Any name gets a provider, made on first use, in this stub; SubSonic builds its
                // providers from the SubSonicService section of the config.
                lock (providers)
                {
                    if (!providers.TryGetValue(name, out var p))
                        providers[name] = p = new DataProvider(name);
                    return p;
                }
            }
        }

        /// <summary>The provider that registered a schema of that table, if any.</summary>
        internal DataProvider Find(string tableName)
        {
            lock (providers) return providers.Values.FirstOrDefault(p => p.GetTableSchema(tableName) != null);
        }
    }

    public static class DataService
    {
        /// <summary>The provider that a query names none of goes to.</summary>
        internal const string DefaultProviderName = "SubSonicProvider";

        internal static DataProvider Provider => GetInstance(DefaultProviderName);

        public static DataProviderCollection Providers { get; } = new DataProviderCollection();

        public static DataProvider GetInstance(string providerName) => Providers[providerName];

        public static DataSet GetDataSet(QueryCommand cmd) => GetInstance(cmd.ProviderName).GetDataSet(cmd);

        /// <summary>Removes the rows of the table whose key columns hold the values given, on the provider that registered the table.</summary>
        public static int Destroy(string tableName, string[] keyColumns, object[] keyValues)
        {
            var provider = Providers.Find(tableName) ?? Provider;
            var table = provider.GetTableSchema(tableName) ?? new TableSchema.Table(tableName, TableType.Table, provider);
            var cmd = new QueryCommand(null, provider.Name);
            cmd.CommandSql = "DELETE FROM " + table.QualifiedName + " WHERE " +
                string.Join(" AND ", keyColumns.Select((c, i) => Conditions.Build(cmd, "[" + c + "]", Comparison.Equals, keyValues[i])));
            return provider.ExecuteQuery(cmd);
        }

        internal static IDataReader GetReader(QueryCommand cmd) => GetInstance(cmd.ProviderName).GetReader(cmd);
        internal static object ExecuteScalar(QueryCommand cmd) => GetInstance(cmd.ProviderName).ExecuteScalar(cmd);
        internal static int ExecuteQuery(QueryCommand cmd) => GetInstance(cmd.ProviderName).ExecuteQuery(cmd);
    }
}
