using System.Collections.Generic;
using System.Data;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        /// <summary>The column's different values among the rows given (a DataTable.Select result) as integers, in the order they first appear.</summary>
        public static List<int> Distinct(this IEnumerable<DataRow> rows, string column)
        {
            return Distinct<int>(rows, column);
        }

        /// <summary>The column's different values among the rows given as T, in the order they first appear; null cells and values that do not convert are left out.</summary>
        public static List<T> Distinct<T>(this IEnumerable<DataRow> rows, string column)
        {
            var values = new List<T>();
            var seen = new HashSet<T>();
            foreach (var row in rows)
            {
                object value;
                if (Objects.TryConvert(row[column], typeof(T), out value) && seen.Add((T)value))
                    values.Add((T)value);
            }
            return values;
        }
    }
}
