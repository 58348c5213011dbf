// Stand-in for ServiceStack.OrmLite.SqlServer: the SQL Server dialect (T-SQL names and types, System.Data.SqlClient).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ServiceStack.OrmLite.SqlServer;

namespace ServiceStack.OrmLite
{
    public static class SqlServerDialect
    {
        public static SqlServerOrmLiteDialectProvider Provider => SqlServerOrmLiteDialectProvider.Instance;
    }
}

namespace ServiceStack.OrmLite.SqlServer
{
    public class SqlServerOrmLiteDialectProvider : OrmLiteDialectProviderBase<SqlServerOrmLiteDialectProvider>
    {
        public static SqlServerOrmLiteDialectProvider Instance = new SqlServerOrmLiteDialectProvider();

        public override IDbConnection CreateConnection(string connectionString, Dictionary<string, string> options) =>
            new SqlConnection(connectionString);

        public override string GetQuotedName(string name) => "[" + name.Replace("]", "]]") + "]";

        protected override string AutoIncrementDefinition => "IDENTITY(1,1)";

        public override string SelectIdentitySql => "SELECT SCOPE_IDENTITY()";

        // SCOPE_IDENTITY() is empty in a later batch; @@IDENTITY holds the connection's last key.
        public override string LastInsertIdSql => "SELECT @@IDENTITY";

        protected override string GetColumnTypeDefinition(Type type)
        {
            // The column types of the models the parts store.
            if (type == typeof(string)) return "VARCHAR(8000)";
            if (type == typeof(int)) return "INTEGER";
            if (type == typeof(DateTime)) return "DATETIME";
            if (type == typeof(bool)) return "BIT";
            if (type == typeof(byte[])) return "VARBINARY(MAX)";
            // Any other type throws here, unlike OrmLite's SQL Server provider, which also maps
            // types such as long, decimal, double and Guid to columns.
            throw new NotSupportedException("No SQL Server column type for " + type);
        }

        public override bool DoesTableExist(IDbCommand dbCmd, string tableName, string schema = null)
        {
            dbCmd.CommandText = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @tableName"
                                + (schema != null ? " AND TABLE_SCHEMA = @schema" : "");
            dbCmd.Parameters.Clear();
            dbCmd.AddParam("@tableName", tableName);
            if (schema != null) dbCmd.AddParam("@schema", schema);
            return Convert.ToInt32(dbCmd.ExecuteScalar()) > 0;
        }
    }
}
