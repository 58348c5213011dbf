using System.Collections.Generic;
using System.Data.SqlClient;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    public static partial class SQL
    {
        /// <summary>Connection strings set by the program, which win over the config's.</summary>
        private static readonly Dictionary<BdItem, string> connectionStrings = new Dictionary<BdItem, string>();

        /// <summary>The databases under the names some callers give them.</summary>
        public static class BD
        {
            public const BdItem Inovar3 = BdItem.Inovar3;
            public const BdItem Misi = BdItem.MISI;
            public const BdItem DB_I9 = BdItem.I9;
        }

        public static class BDs
        {
            public const BdItem Inovar = BdItem.Inovar;
            public const BdItem EFA = BdItem.EFA;
            public const BdItem InovarAlunos = BdItem.INOVAR_ALUNOS;
            public const BdItem INOVAR_ALUNOS = BdItem.INOVAR_ALUNOS;
        }

        public static class Connection
        {
            public const BdItem bd_movimentos = BdItem.bd_movimentos;
        }

        public const BdItem bdidentmais = BdItem.bdidentmais;

        /// <summary>The data provider kind that names System.Data.SqlClient, as the membership administration takes it.</summary>
        public const int SqlClient = 1;

        /// <summary>Makes the database use this connection string from now on in this process, whatever the config says.</summary>
        public static void SetConnectionString(BdItem bd, string connectionString)
        {
            lock (connectionStrings)
                connectionStrings[bd] = connectionString;
        }

        /// <summary>The name of the database (its Initial Catalog), as cross-database SQL writes it ("name.dbo.table"); "" when it has no connection string.</summary>
        public static string GetBdName(BdItem bd)
        {
            return GetBdName(GetConnectionString(bd));
        }

        /// <summary>The Initial Catalog of the connection string; "" for a blank one.</summary>
        public static string GetBdName(string connectionString)
        {
            if (string.IsNullOrWhiteSpace(connectionString)) return "";
            return new SqlConnectionStringBuilder(connectionString).InitialCatalog;
        }

        /// <summary>Whether a connection to the database opens; false when it has no connection string.</summary>
        public static bool CanConnectTo(BdItem bd)
        {
            var connectionString = GetConnectionString(bd);
            if (string.IsNullOrWhiteSpace(connectionString)) return false;
            try
            {
                using (var connection = new SqlConnection(connectionString))
                    connection.Open();
                return true;
            }
            catch (SqlException)
            {
                return false;
            }
        }
    }
}
