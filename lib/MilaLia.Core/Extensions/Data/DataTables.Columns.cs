using System.Collections.Generic;
using System.Data;
using System.Linq;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        /// <summary>The first column's different values as integers (ids), in the order they first appear.</summary>
        public static List<int> Distinct(this DataTable table)
        {
            return table.Distinct<int>(table.Columns[0].ColumnName);
        }

        /// <summary>The first column's different values as T, in the order they first appear.</summary>
        public static List<T> Distinct<T>(this DataTable table)
        {
            return table.Distinct<T>(table.Columns[0].ColumnName);
        }

        /// <summary>The column's different values as integers (ids), in the order they first appear; null cells and values that are no number are left out.</summary>
        public static List<int> Distinct(this DataTable table, string column)
        {
            return table.Distinct<int>(column);
        }

        /// <summary>The column's different values as T, in the order they first appear; null cells and values that do not convert are left out.</summary>
        public static List<T> Distinct<T>(this DataTable table, string column)
        {
            var values = new List<T>();
            var seen = new HashSet<T>();
            foreach (DataRow row in table.Rows)
            {
                object value;
                if (Objects.TryConvert(row[column], typeof(T), out value) && seen.Add((T)value))
                    values.Add((T)value);
            }
            return values;
        }

        /// <summary>The first column, one integer per row (0 for a null cell).</summary>
        public static List<int> ColumnAsList(this DataTable table)
        {
            return table.ColumnAsList<int>();
        }

        /// <summary>The column, one integer per row (0 for a null cell).</summary>
        public static List<int> ColumnAsList(this DataTable table, string column)
        {
            return table.ColumnAsList<int>(column);
        }

        /// <summary>The first column, one T per row (default(T) for a null cell).</summary>
        public static List<T> ColumnAsList<T>(this DataTable table)
        {
            return table.ColumnAsList<T>(table.Columns[0].ColumnName);
        }

        /// <summary>The column, one T per row (default(T) for a null cell or a value that does not convert).</summary>
        public static List<T> ColumnAsList<T>(this DataTable table, string column)
        {
            return table.Rows.Cast<DataRow>().Select(r => r[column].As<T>()).ToList();
        }

        /// <summary>Same as ColumnAsList.</summary>
        public static List<T> ToList<T>(this DataTable table, string column)
        {
            return table.ColumnAsList<T>(column);
        }

        public static List<string> ColumnNames(this DataTable table)
        {
            return table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToList();
        }
    }
}
