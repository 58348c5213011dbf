// Stand-in for SubSonic 2.x's QueryCommand (SQL text or procedure name with its parameters), InlineQuery (SQL
// text with values bound in the order of its @names) and StoredProcedure (the command of a generated procedure call).
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;

namespace SubSonic
{
    internal class QueryParameter
    {
        public string ParameterName { get; set; }
        public object ParameterValue { get; set; }
        public DbType? DataType { get; set; }
        public ParameterDirection Mode { get; set; } = ParameterDirection.Input;
        public int Size { get; set; }
        public int? Scale { get; set; }
        public int? Precision { get; set; }
    }

    public class QueryCommand
    {
        public QueryCommand(string sql, string providerName)
        {
            CommandSql = sql;
            ProviderName = providerName ?? DataService.DefaultProviderName;
            CommandType = CommandType.Text;
        }

        public string CommandSql { get; set; }
        public CommandType CommandType { get; set; }
        public int CommandTimeout { get; set; }
        public string ProviderName { get; set; }
        internal List<QueryParameter> Parameters { get; } = new List<QueryParameter>();

        public void AddParameter(string parameterName, object parameterValue, DbType dataType) => AddParameter(parameterName, parameterValue, dataType, null, null);

        public void AddParameter(string parameterName, object parameterValue, DbType? dataType, int? scale, int? precision)
        {
            Parameters.RemoveAll(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase));
            Parameters.Add(new QueryParameter
            {
                ParameterName = parameterName,
                ParameterValue = parameterValue is Enum ? Convert.ChangeType(parameterValue, Enum.GetUnderlyingType(parameterValue.GetType())) : parameterValue,
                DataType = dataType,
                Scale = scale,
                Precision = precision,
            });
        }

        /// <summary>A parameter whose value the procedure sets; text gets room for 4000 characters.</summary>
        public void AddOutputParameter(string parameterName, DbType dataType, int? scale, int? precision)
        {
            AddParameter(parameterName, null, dataType, scale, precision);
            var p = Parameters[Parameters.Count - 1];
            p.Mode = ParameterDirection.Output;
            p.Size = dataType == DbType.AnsiString || dataType == DbType.String ? 4000 : 0;
        }

        /// <summary>Adds a parameter named after the next free @pN and returns that name, for SQL built here.</summary>
        internal string AddParameter(object value, DbType? dataType)
        {
            var name = "@p" + Parameters.Count;
            AddParameter(name, value is DBNull ? null : value, dataType, null, null);
            return name;
        }
    }

    public class InlineQuery
    {
        private readonly string providerName;

        public InlineQuery() : this(DataService.DefaultProviderName) { }

        public InlineQuery(string providerName) { this.providerName = providerName; }

        public InlineQuery(DataProvider provider) : this(provider.Name) { }

        /// <summary>Binds the values to the distinct @names of the SQL, in the order they first appear.</summary>
        internal QueryCommand GetCommand(string sql, object[] values)
        {
            var cmd = new QueryCommand(sql, providerName);
            values = values ?? new object[0];
            var names = Regex.Matches(sql, @"(?<![@\w])@\w+").Cast<Match>().Select(m => m.Value)
                .Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            if (values.Length > names.Count)
                throw new ArgumentException("The SQL names " + names.Count + " parameters but " + values.Length + " values were given.");
            for (int i = 0; i < values.Length; i++) cmd.AddParameter(names[i], values[i], null, null, null);
            return cmd;
        }

        public TList ExecuteAsCollection<TList>(string sql, params object[] values) where TList : IAbstractList, new()
        {
            var list = new TList();
            list.LoadAndCloseReader(DataService.GetReader(GetCommand(sql, values)));
            return list;
        }

        /// <summary>The rows as T: a record or object filled by column name, or the first column for a simple type.</summary>
        public List<T> ExecuteTypedList<T>(string sql, params object[] values) where T : new() =>
            Mapping.ToTypedList<T>(DataService.GetReader(GetCommand(sql, values)));
    }

    public class StoredProcedure
    {
        public StoredProcedure(string spName, DataProvider provider, string schemaName)
        {
            Command = new QueryCommand(string.IsNullOrEmpty(schemaName) ? "[" + spName + "]" : "[" + schemaName + "].[" + spName + "]", provider.Name)
            {
                CommandType = CommandType.StoredProcedure,
            };
        }

        public QueryCommand Command { get; set; }
    }
}
