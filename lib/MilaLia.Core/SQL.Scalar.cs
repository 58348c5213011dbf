using System.Data.SqlClient;
using MilaLia.Core.Extensions;

namespace MilaLia.Core
{
    public static partial class SQL
    {
        /// <summary>The first column of the first row as T, on the connection string given; default(T) when there is none.</summary>
        public static T S<T>(string connectionString, string sql, params SqlParameter[] parameters)
        {
            return Run(connectionString, sql, parameters, command => command.ExecuteScalar()).As<T>();
        }
    }
}
