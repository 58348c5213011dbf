using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using System.Text.RegularExpressions;

namespace MilaLia.Core.Extensions
{
    public static partial class StringExt
    {
        /// <summary>string.Format with this text as the format.</summary>
        public static string FormatWith(this string format, params object[] args)
        {
            return string.Format(format, args);
        }

        public static bool NullOrEmpty(this string text)
        {
            return string.IsNullOrEmpty(text);
        }

        public static bool NullOrWhiteSpace(this string text)
        {
            return string.IsNullOrWhiteSpace(text);
        }

        /// <summary>Doubles the single quotes, so the text fits inside a quoted SQL (or DataTable filter) literal.</summary>
        public static string EscapeToSql(this string text)
        {
            return text?.Replace("'", "''");
        }

        /// <summary>The text without its accents and cedillas ("Conceição" gives "Conceicao").</summary>
        public static string StripAccents(this string text)
        {
            if (text == null) return null;
            var letters = text.Normalize(NormalizationForm.FormD)
                .Where(c => CharUnicodeInfo.GetUnicodeCategory(c) != UnicodeCategory.NonSpacingMark);
            return new string(letters.ToArray()).Normalize(NormalizationForm.FormC);
        }

        /// <summary>
        /// The text as searches compare it: without accents, in upper case, trimmed and with each
        /// run of blanks made one space; "" for Nothing. "  Matemática  A " gives "MATEMATICA A".
        /// </summary>
        public static string NormComp2(this string text)
        {
            if (text == null) return "";
            return Regex.Replace(text.StripAccents().ToUpperInvariant().Trim(), @"\s+", " ");
        }

        /// <summary>Whether the text (trimmed) is a whole number.</summary>
        public static bool IsInteger(this string text)
        {
            long number;
            return long.TryParse(text?.Trim(), NumberStyles.Integer, CultureInfo.CurrentCulture, out number);
        }

        /// <summary>The text as an Integer; 0 when it is blank or no whole number.</summary>
        public static int CInteger(this string text)
        {
            return text.As(0);
        }

        /// <summary>The text as an Integer; the default given when it is blank or no whole number.</summary>
        public static int CInteger(this string text, int defaultValue)
        {
            return text.As(defaultValue);
        }

        /// <summary>The text as a Boolean ("True", "1", "0", ...); False when it reads as neither.</summary>
        public static bool CBoolean(this string text)
        {
            return text.As(false);
        }

        /// <summary>The date the text holds in the current culture; Nothing when it holds none.</summary>
        public static DateTime? ToDate(this string text)
        {
            DateTime date;
            return DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date) ? date : (DateTime?)null;
        }

        /// <summary>The text before the first separator and the text after it; the whole text alone when it has no separator.</summary>
        public static string[] SplitOnFirst(this string text, string separator)
        {
            return text.Split(new[] { separator }, 2, StringSplitOptions.None);
        }

        /// <summary>Pieces of the given lengths, then the rest of the text as the last piece ("abcdef" by 2 gives "ab", "cdef").</summary>
        public static string[] SplitIntoLengths(this string text, params int[] lengths)
        {
            var pieces = new string[lengths.Length + 1];
            var start = 0;
            for (var i = 0; i < lengths.Length; i++)
            {
                var length = Math.Max(0, Math.Min(lengths[i], text.Length - start));
                pieces[i] = text.Substring(start, length);
                start += length;
            }
            pieces[lengths.Length] = text.Substring(start);
            return pieces;
        }

        /// <summary>The text file embedded in the calling assembly under this name (e.g. "Q_Pessoal.sql"), read as UTF-8.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string LoadEmbeddedText(this string name)
        {
            return EmbeddedResourceLoader.LoadEmbeddedText(Assembly.GetCallingAssembly(), name);
        }
    }
}
