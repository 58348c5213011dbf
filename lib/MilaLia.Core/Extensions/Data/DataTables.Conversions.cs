using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        /// <summary>Key column to value column, ids to texts; a repeated key keeps its last row.</summary>
        public static Dictionary<int, string> ToDictionary(this DataTable table, string keyColumn, string valueColumn)
        {
            return table.ToDictionary<int, string>(keyColumn, valueColumn);
        }

        /// <summary>The first column to the second, ids to texts.</summary>
        public static Dictionary<int, string> ToDictionary(this DataTable table)
        {
            return table.ToDictionary<int, string>();
        }

        /// <summary>The first column to the second.</summary>
        public static Dictionary<TKey, TValue> ToDictionary<TKey, TValue>(this DataTable table)
        {
            return table.ToDictionary<TKey, TValue>(table.Columns[0].ColumnName, table.Columns[1].ColumnName);
        }

        /// <summary>Key column to value column; a repeated key keeps its last row, a row whose key is null is left out.</summary>
        public static Dictionary<TKey, TValue> ToDictionary<TKey, TValue>(this DataTable table, string keyColumn, string valueColumn)
        {
            var dictionary = new Dictionary<TKey, TValue>();
            foreach (DataRow row in table.Rows)
            {
                object key;
                if (Objects.TryConvert(row[keyColumn], typeof(TKey), out key))
                    dictionary[(TKey)key] = row[valueColumn].As<TValue>();
            }
            return dictionary;
        }

        /// <summary>
        /// One new T per row, each public property or field set from the column of the same name
        /// (any case); null cells and missing columns leave the member as T makes it.
        /// </summary>
        public static List<T> ToTypedList<T>(this DataTable table)
        {
            var setters = new List<Action<object, DataRow>>();
            foreach (DataColumn column in table.Columns)
            {
                var name = column.ColumnName;
                var property = typeof(T).GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (property != null && property.CanWrite && property.GetIndexParameters().Length == 0)
                    setters.Add(Setter(name, property.PropertyType, (o, v) => property.SetValue(o, v)));
                var field = typeof(T).GetField(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (property == null && field != null && !field.IsInitOnly)
                    setters.Add(Setter(name, field.FieldType, field.SetValue));
            }
            var list = new List<T>();
            foreach (DataRow row in table.Rows)
            {
                object item = Activator.CreateInstance(typeof(T), true);
                foreach (var set in setters) set(item, row);
                list.Add((T)item);
            }
            return list;
        }

        private static Action<object, DataRow> Setter(string column, Type type, Action<object, object> set)
        {
            return (item, row) =>
            {
                object value;
                if (Objects.TryConvert(row[column], type, out value)) set(item, value);
            };
        }

        /// <summary>The table as CSV text: comma-separated, a field with a comma, quote or line break quoted, lines ended by CRLF; the column names first when header is true.</summary>
        public static string ToCsv(this DataTable table, bool header)
        {
            var csv = new StringBuilder();
            if (header)
                csv.Append(string.Join(",", table.Columns.Cast<DataColumn>().Select(c => CsvField(c.ColumnName)))).Append("\r\n");
            foreach (DataRow row in table.Rows)
                csv.Append(string.Join(",", row.ItemArray.Select(v => CsvField(Convert.ToString(v, CultureInfo.CurrentCulture))))).Append("\r\n");
            return csv.ToString();
        }

        private static string CsvField(string text)
        {
            if (text.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0) return text;
            return "\"" + text.Replace("\"", "\"\"") + "\"";
        }
    }
}
