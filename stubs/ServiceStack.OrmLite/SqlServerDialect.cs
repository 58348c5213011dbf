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

        protected override string GetColumnTypeDefinition(Type type)
        {
            if (type == typeof(string)) return "VARCHAR(8000)";
            if (type == typeof(int)) return "INTEGER";
            if (type == typeof(long)) return "BIGINT";
            if (type == typeof(short)) return "SMALLINT";
            if (type == typeof(byte)) return "TINYINT";
            if (type == typeof(bool)) return "BIT";
            if (type == typeof(DateTime)) return "DATETIME";
            if (type == typeof(DateTimeOffset)) return "DATETIMEOFFSET";
            if (type == typeof(TimeSpan)) return "TIME";
            if (type == typeof(decimal)) return "DECIMAL(38,6)";
            if (type == typeof(double)) return "FLOAT";
            if (type == typeof(float)) return "REAL";
            if (type == typeof(Guid)) return "UniqueIdentifier";
            if (type == typeof(byte[])) return "VARBINARY(MAX)";
            return "VARCHAR(MAX)";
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
