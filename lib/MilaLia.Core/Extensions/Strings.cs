using System;
using System.Linq;

namespace MilaLia.Core.Extensions
{
    public static partial class Strings
    {
        /// <summary>The text without any of the given characters.</summary>
        public static string RemovePieces(this string text, params char[] pieces)
        {
            if (text == null || pieces == null) return text;
            return new string(text.Where(c => !pieces.Contains(c)).ToArray());
        }

        /// <summary>Whether the text reads as a date in the current culture.</summary>
        public static bool IsDate(this string text)
        {
            DateTime date;
            return DateTime.TryParse(text, out date);
        }

        /// <summary>The number the text's digits make, read left to right ("1.º ano" gives 1, "10A" 10); 0 when it has none.</summary>
        public static int ExtractDigits(this string text)
        {
            if (string.IsNullOrEmpty(text)) return 0;
            var digits = new string(text.Where(char.IsDigit).ToArray());
            int value;
            return int.TryParse(digits, out value) ? value : 0;
        }
    }
}
