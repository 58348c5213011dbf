using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace MilaLia.Core.Extensions
{
    public static partial class Dates
    {
        /// <summary>"yyyyMMdd", e.g. 20240305: the form SQL Server reads the same whatever its language.</summary>
        public static string To_yyyymmdd_ZeroPadded(this DateTime date)
        {
            return date.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
        }

        /// <summary>"dd-MM-yyyy", e.g. 05-03-2024.</summary>
        public static string To_ddmmyyyy_ZeroPadded(this DateTime date)
        {
            return date.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture);
        }

        private static readonly string[] PortugueseWeekDays =
            { "Domingo", "Segunda-Feira", "Terça-Feira", "Quarta-Feira", "Quinta-Feira", "Sexta-Feira", "Sábado" };

        public static string WeekDayPortuguese(this DateTime date)
        {
            return PortugueseWeekDays[(int)date.DayOfWeek];
        }

        /// <summary>
        /// The school days of the date's week, Monday to Saturday (a Sunday belongs to the week
        /// that ends with it), at midnight.
        /// </summary>
        public static List<DateTime> GetWeekDates(this DateTime date)
        {
            var daysSinceMonday = ((int)date.DayOfWeek + 6) % 7;
            var monday = date.Date.AddDays(-daysSinceMonday);
            return Enumerable.Range(0, 6).Select(i => monday.AddDays(i)).ToList();
        }

        /// <summary>Whether the date lies from start to end, both included.</summary>
        public static bool IsBetween(this DateTime date, DateTime start, DateTime end)
        {
            return date >= start && date <= end;
        }
    }
}
