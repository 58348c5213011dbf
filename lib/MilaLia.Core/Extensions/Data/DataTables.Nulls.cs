using System;
using System.Data;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        /// <summary>SQL Server's date 0, which ISNULL(date, 0) gives.</summary>
        private static readonly DateTime NoDate = new DateTime(1900, 1, 1);

        /// <summary>
        /// Fills the null cells with what ISNULL(column, 0) would give: 0 in number columns,
        /// false in bit columns, text in text columns and, when dates is true, 1900-01-01 in date
        /// columns. Other columns keep their nulls.
        /// </summary>
        public static void UnNullify(this DataTable table, string text = "", bool dates = true)
        {
            foreach (DataColumn column in table.Columns)
            {
                if (!string.IsNullOrEmpty(column.Expression)) continue;
                var filler = Filler(column.DataType, text, dates);
                if (filler == null) continue;
                var readOnly = column.ReadOnly;
                column.ReadOnly = false;
                foreach (DataRow row in table.Rows)
                    if (row.RowState != DataRowState.Deleted && row.IsNull(column))
                        row[column] = filler;
                column.ReadOnly = readOnly;
            }
        }

        public static void UnNullify(this DataTable table, bool dates)
        {
            table.UnNullify("", dates);
        }

        private static object Filler(Type type, string text, bool dates)
        {
            if (type == typeof(string)) return text;
            if (type == typeof(bool)) return false;
            if (type == typeof(DateTime)) return dates ? (object)NoDate : null;
            if (type == typeof(char) || !type.IsPrimitive && type != typeof(decimal)) return null;
            return Convert.ChangeType(0, type);
        }

        /// <summary>
        /// The rows in the order of the columns given ("Nome" or "Ordem, Fk_Ano"), ascending or
        /// descending; ToTable gives them as a new table.
        /// </summary>
        public static DataView Sort(this DataTable table, string columns, bool ascending = true)
        {
            var view = new DataView(table);
            var order = columns.Split(',');
            for (var i = 0; i < order.Length; i++)
                order[i] = order[i].Trim() + (ascending ? "" : " DESC");
            view.Sort = string.Join(", ", order);
            return view;
        }
    }
}
