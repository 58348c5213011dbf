using System.Data;
using MilaLia.Core.Extensions;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataRows
    {
        /// <summary>The row's column as T; defaultValue when the table has no such column or the value is null or does not convert.</summary>
        public static T Try<T>(this DataRow row, string column, T defaultValue)
        {
            if (row == null || !row.Table.Columns.Contains(column)) return defaultValue;
            return row[column].As(defaultValue);
        }

        public static T Try<T>(this DataRow row, string column)
        {
            return row.Try(column, default(T));
        }

        /// <summary>The row's column as text; "" when the table has no such column or the value is null.</summary>
        public static string Try(this DataRow row, string column)
        {
            return row.Try(column, "");
        }

        /// <summary>The defaults that stand for a null cell.</summary>
        public static class NullValue
        {
            public const int Int = 0;
        }
    }
}
