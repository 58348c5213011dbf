using System.Data;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Extensions.Data
{
    /// <summary>
    /// VB sees this class as a module: where MilaLia.Core.Extensions.Data is imported, callers
    /// write its members unqualified (Distinct(dt, "Fk_Aluno")) or under the namespace.
    /// </summary>
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public static partial class DataTables
    {
        /// <summary>The first column of the first row as T; defaultValue when there is no row or the cell is null or does not convert.</summary>
        public static T FirstCell<T>(this DataTable table, T defaultValue)
        {
            if (table == null || table.Rows.Count == 0 || table.Columns.Count == 0) return defaultValue;
            return table.Rows[0][0].As(defaultValue);
        }

        /// <summary>The first column of the first row as T; default(T) when there is none.</summary>
        public static T FirstCell<T>(this DataTable table)
        {
            return table.FirstCell(default(T));
        }
    }
}
