using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    public static partial class SQL
    {
        private static readonly Dictionary<Type, SqlDbType> SqlTypes = new Dictionary<Type, SqlDbType>
        {
            { typeof(int), SqlDbType.Int }, { typeof(long), SqlDbType.BigInt }, { typeof(short), SqlDbType.SmallInt },
            { typeof(byte), SqlDbType.TinyInt }, { typeof(bool), SqlDbType.Bit }, { typeof(decimal), SqlDbType.Decimal },
            { typeof(double), SqlDbType.Float }, { typeof(float), SqlDbType.Real }, { typeof(DateTime), SqlDbType.DateTime },
            { typeof(string), SqlDbType.NVarChar }, { typeof(Guid), SqlDbType.UniqueIdentifier },
            { typeof(byte[]), SqlDbType.VarBinary }, { typeof(TimeSpan), SqlDbType.Time }
        };

        /// <summary>
        /// A parameter typed after T (Integer gives an int parameter, Date a datetime, String an
        /// nvarchar, a Nullable its value's type, an enum its number); Nothing gives NULL.
        /// </summary>
        public static SqlParameter Parameter<T>(string name, T value)
        {
            var type = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
            if (type.IsEnum) type = Enum.GetUnderlyingType(type);
            var parameter = new SqlParameter(ParameterName(name), (object)value ?? DBNull.Value);
            SqlDbType sqlType;
            if (SqlTypes.TryGetValue(type, out sqlType)) parameter.SqlDbType = sqlType;
            if (value != null && typeof(T).IsEnum) parameter.Value = Convert.ChangeType(value, type);
            return parameter;
        }

        /// <summary>The first column of the first row as T; default(T) when there is none.</summary>
        public static T S<T>(BdItem bd, string sql, params SqlParameter[] parameters)
        {
            return Run(RequireConnectionString(bd), sql, parameters, command => command.ExecuteScalar()).As<T>();
        }

        public static DataTable Q(string connectionString, string sql, SqlParameter parameter, params SqlParameter[] parameters)
        {
            return Q(connectionString, sql, Join(parameter, parameters));
        }

        public static DataTable Q(BdItem bd, string sql, SqlParameter parameter, params SqlParameter[] parameters)
        {
            return Q(bd, sql, Join(parameter, parameters));
        }

        public static int X(BdItem bd, string sql, SqlParameter parameter, params SqlParameter[] parameters)
        {
            return X(bd, sql, Join(parameter, parameters));
        }

        /// <summary>Reads a table from the database given by its BdItem number (CType(2, BdItem)).</summary>
        public static DataTable Q(int bd, string sql, params SqlParameter[] parameters)
        {
            return Q((BdItem)bd, sql, parameters);
        }

        /// <summary>Runs a statement that may take longer than the default 30 s; timeout in seconds (0 waits for ever).</summary>
        public static int X(string connectionString, string sql, int timeout, IEnumerable<SqlParameter> parameters = null)
        {
            return Run(connectionString, sql, parameters?.ToArray(), command => command.ExecuteNonQuery(), timeout);
        }

        public static int X(BdItem bd, string sql, int timeout, IEnumerable<SqlParameter> parameters = null)
        {
            return X(RequireConnectionString(bd), sql, timeout, parameters);
        }
    }
}
