// Stand-in for SubSonic 2.x's legacy Query on one table: SELECT * with its WHERE conditions, or an UPDATE of the
// columns set with AddUpdateSetting, run through the table's provider.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SubSonic
{
    public class Query
    {
        private readonly List<KeyValuePair<string, object>> wheres = new List<KeyValuePair<string, object>>();
        private readonly List<KeyValuePair<string, object>> updateSettings = new List<KeyValuePair<string, object>>();
        private readonly TableSchema.Table schema;

        public Query(TableSchema.Table table)
        {
            schema = table;
        }

        public QueryType QueryType { get; set; } = QueryType.Select;

        public Query WHERE(string columnName, object value)
        {
            wheres.Add(new KeyValuePair<string, object>(columnName, value));
            return this;
        }

        /// <summary>A column = value pair for a Query of QueryType Update.</summary>
        public Query AddUpdateSetting(string columnName, object value)
        {
            updateSettings.Add(new KeyValuePair<string, object>(columnName, value));
            return this;
        }

        private QueryCommand BuildCommand()
        {
            var cmd = new QueryCommand(null, schema.Provider.Name);
            string head;
            switch (QueryType)
            {
                case QueryType.Select:
                    head = "SELECT * FROM " + schema.QualifiedName;
                    break;
                case QueryType.Update:
                    if (updateSettings.Count == 0) throw new InvalidOperationException("The update sets no column.");
                    head = "UPDATE " + schema.QualifiedName + " SET " +
                        string.Join(", ", updateSettings.Select(s => "[" + s.Key + "] = " + cmd.AddParameter(s.Value, schema.GetColumn(s.Key)?.DataType)));
                    break;
                // Any query type other than Select or Update throws in this stub; SubSonic's
                // legacy Query also builds other kinds, such as a DELETE.
                default:
                    throw new NotSupportedException("Query of type " + QueryType + " is not supported here.");
            }
            var where = string.Join(" AND ", wheres.Select(w => Conditions.Build(cmd, "[" + w.Key + "]", Comparison.Equals, w.Value)));
            cmd.CommandSql = head + (where == "" ? "" : " WHERE " + where);
            return cmd;
        }

        public IDataReader ExecuteReader() => schema.Provider.GetReader(BuildCommand());

        public int Execute() => schema.Provider.ExecuteQuery(BuildCommand());
    }
}
