using System;
using System.Linq;

namespace MilaLia.Core.Extensions
{
    public static partial class Strings
    {
        /// <summary>string.Format with this text as the format.</summary>
        public static string FormatWith(this string format, params object[] args)
        {
            return string.Format(format, args);
        }

        public static bool NullOrWhiteSpace(this string text)
        {
            return string.IsNullOrWhiteSpace(text);
        }

        /// <summary>The text without any of the given characters.</summary>
        public static string RemovePieces(this string text, params char[] pieces)
        {
            if (text == null || pieces == null) return text;
            return new string(text.Where(c => !pieces.Contains(c)).ToArray());
        }

        /// <summary>Doubles the single quotes, so the text fits inside a quoted SQL (or DataTable filter) literal.</summary>
        public static string EscapeToSql(this string text)
        {
            return text?.Replace("'", "''");
        }

        /// <summary>Whether the text reads as a date in the current culture.</summary>
        public static bool IsDate(this string text)
        {
            DateTime date;
            return DateTime.TryParse(text, out date);
        }
    }
}
