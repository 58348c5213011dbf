using System;
using System.Globalization;

namespace MilaLia.Core.Extensions
{
    public static partial class Dates
    {
        /// <summary>The day as SQL text "yyyyMMdd" (20240305), which SQL Server reads the same whatever its language.</summary>
        public static string ToSqlDate(this DateTime date)
        {
            return date.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
        }

        /// <summary>Day and time as SQL text "yyyy-MM-ddTHH:mm:ss" (ISO 8601), read the same whatever the server's language.</summary>
        public static string ToSqlDateTime(this DateTime date)
        {
            return date.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture);
        }

        /// <summary>"dd-MM-yyyy HH:mm:ss", e.g. 05-03-2024 14:30:00.</summary>
        public static string To_ddmmyyyyhhmmss(this DateTime date)
        {
            return date.ToString("dd-MM-yyyy HH:mm:ss", CultureInfo.InvariantCulture);
        }

        /// <summary>"dd-MM-yyyy", or whenNull ("" unless given) when there is no date.</summary>
        public static string To_ddmmyyyy_ZeroPadded(this DateTime? date, string whenNull = "")
        {
            return date.HasValue ? date.Value.To_ddmmyyyy_ZeroPadded() : whenNull;
        }

        private static readonly string[] PortugueseMonths =
            { "Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro" };

        /// <summary>The day written out in Portuguese with its weekday: "Terça-Feira, 5 de Março de 2024".</summary>
        public static string ToLongStringWithWeekDayPortuguese(this DateTime date)
        {
            return date.WeekDayPortuguese() + ", " + date.Day + " de " + PortugueseMonths[date.Month - 1] + " de " + date.Year;
        }

        /// <summary>Sets the time of day of the date to the time the text holds ("14:30"); a text that holds none leaves the date as it is.</summary>
        public static void SetTimeTo(this ref DateTime date, string time)
        {
            TimeSpan t;
            if (TimeSpan.TryParse(time?.Trim(), CultureInfo.InvariantCulture, out t))
                date = date.Date.Add(t);
        }

        /// <summary>The first day from this date (itself included) that falls on the weekday.</summary>
        public static DateTime GetNext(this DateTime date, DayOfWeek day)
        {
            return date.AddDays(((int)day - (int)date.DayOfWeek + 7) % 7);
        }
    }
}
