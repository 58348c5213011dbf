using System.Data;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        /// <summary>The first column of the first row as T; defaultValue when there is no row or the cell is null or does not convert.</summary>
        public static T FirstCell<T>(this DataTable table, T defaultValue)
        {
            if (table == null || table.Rows.Count == 0 || table.Columns.Count == 0) return defaultValue;
            return table.Rows[0][0].As(defaultValue);
        }
    }
}
