using System;

namespace MilaLia.Core.Extensions
{
    public static partial class Dates
    {
        /// <summary>The date as To_yyyymmdd_ZeroPadded writes it, or whenNull ("" unless given) when there is no date.</summary>
        public static string To_yyyymmdd_ZeroPadded(this DateTime? date, string whenNull = "")
        {
            return date.HasValue ? date.Value.To_yyyymmdd_ZeroPadded() : whenNull;
        }
    }
}
