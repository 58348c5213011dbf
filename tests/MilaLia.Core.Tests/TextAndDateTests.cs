/*
 * Checks string and date extension methods. These cover formatting, blank tests, removing
 * characters, escaping for SQL, Portuguese day texts, week and range calculations, accent-free
 * comparison, tolerant conversions, splitting and a keyed encryption. Fixed dates keep week days
 * known: 5 March 2024 is a Tuesday and 10 March 2024 a Sunday.
 */
using System;
using System.Linq;
using MilaLia.Core.Extensions;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class TextAndDateTests
    {
        [Fact]
        public void Strings_Rules()
        {
            Assert.Equal("Fax: 21 000", "Fax: {0}".FormatWith("21 000"));
            Assert.Equal("a.b.c", "{0}.{1}.{2}".FormatWith("a", "b", "c"));
            // A placeholder with no matching argument throws FormatException, as string.Format
            // does.
            Assert.Throws<FormatException>(() => "{1}".FormatWith("only one"));
            Assert.True(((string)null).NullOrWhiteSpace());
            Assert.True(" \t".NullOrWhiteSpace());
            Assert.False("x".NullOrWhiteSpace());
            // Every listed character is removed wherever it occurs, and the rest keeps its order.
            Assert.Equal("Folha1", "Fo*lh:a/1?[]".RemovePieces('*', ':', '/', '?', ']', '['));
            // Each single quote is doubled, so the text can sit inside a SQL string literal.
            Assert.Equal("O''Neil ''x''", "O'Neil 'x'".EscapeToSql());
            Assert.True("2024-03-05".IsDate());
            Assert.False("segunda".IsDate());
        }

        [Fact]
        public void Dates_Formats()
        {
            var d = new DateTime(2024, 3, 5, 14, 30, 0);
            // Month and day are padded to two digits, so 3 and 5 become 03 and 05.
            Assert.Equal("20240305", d.To_yyyymmdd_ZeroPadded());
            Assert.Equal("05-03-2024", d.To_ddmmyyyy_ZeroPadded());
            Assert.Equal("Terça-Feira", d.WeekDayPortuguese());
            Assert.Equal("Domingo", new DateTime(2024, 3, 10).WeekDayPortuguese());
        }

        [Theory]
        [InlineData(2024, 3, 4)]   // Monday
        [InlineData(2024, 3, 10)]  // Sunday ends the week
        public void GetWeekDates_GivesMondayToSaturdayOfTheWeek(int y, int m, int day)
        {
            // Both a Monday and the following Sunday give the same dates, 4 to 9 March, with the
            // time of day dropped.
            var week = new DateTime(y, m, day, 10, 0, 0).GetWeekDates();
            // The week has six dates, Monday to Saturday, with Sunday left out.
            Assert.Equal(6, week.Count);
            Assert.Equal(new DateTime(2024, 3, 4), week.First());
            Assert.Equal(new DateTime(2024, 3, 9), week.Last());
        }

        [Fact]
        public void Ranges_IncludeBothEnds()
        {
            var start = new DateTime(2024, 9, 1);
            var end = new DateTime(2025, 6, 30);
            Assert.True(start.IsBetween(start, end));
            Assert.True(end.IsBetween(start, end));
            Assert.False(end.AddDays(1).IsBetween(start, end));
            // Between includes both bounds for integers, as IsBetween does for dates.
            Assert.True(0.Between(0, 4));
            Assert.True(4.Between(0, 4));
            Assert.False((-1).Between(0, 4));
            Assert.False(5.Between(0, 4));
        }

        [Fact]
        public void Searches_CompareWithoutAccentsCaseOrExtraBlanks()
        {
            // Accents are removed and letters upper-cased. Leading and trailing blanks are
            // trimmed, and inner runs of spaces and tabs become one space.
            Assert.Equal("MATEMATICA A", "  Matemática 	 A ".NormComp2());
            Assert.Contains("MAT".NormComp2(), "Matemática".NormComp2());
            // Null gives an empty string, so callers can compare without a null check.
            Assert.Equal("", ((string)null).NormComp2());
            Assert.Equal("Conceicao e Joao", "Conceição e João".StripAccents());
            Assert.True("".NullOrEmpty());
            // A single space is not empty for NullOrEmpty; only NullOrWhiteSpace treats it as
            // blank.
            Assert.False(" ".NullOrEmpty());
        }

        [Fact]
        public void TextConversions_FallBackToZeroFalseOrNothing()
        {
            // Surrounding blanks are ignored, but any other non-digit turns the whole text into 0.
            Assert.Equal(42, " 42 ".CInteger());
            Assert.Equal(0, "4a".CInteger());
            Assert.True("1".CBoolean());
            Assert.True("True".CBoolean());
            // Text that is neither of the accepted forms gives false instead of throwing.
            Assert.False("talvez".CBoolean());
            Assert.True(" 123 ".IsInteger());
            Assert.False("12.5".IsInteger());
            // 31 February does not exist, so ToDate returns null rather than throwing.
            Assert.Null("31-02-2024".ToDate());
            Assert.Equal(new DateTime(2024, 3, 5), "2024-03-05".ToDate());
        }

        [Fact]
        public void Splits()
        {
            // Only the first separator splits, and the rest stays in the second part. Without a
            // separator the whole text is the single part.
            Assert.Equal(new[] { "12", "Matemática#A" }, "12#Matemática#A".SplitOnFirst("#"));
            Assert.Equal(new[] { "sem" }, "sem".SplitOnFirst("#"));
            // Pieces are cut at the given lengths. A length longer than what remains takes the
            // rest, and a piece past the end is empty.
            Assert.Equal(new[] { "ab", "cde", "f" }, "abcdef".SplitIntoLengths(2, 3));
            Assert.Equal(new[] { "ab", "" }, "ab".SplitIntoLengths(5));
        }

        [Fact]
        public void Encrypt_IsRepeatableAndDependsOnTheKey()
        {
            var a = "segredo".Encrypt("chave1");
            // The same text and key give the same result whether called as an extension or as a
            // static method.
            Assert.Equal(a, StringExt.Encrypt("segredo", "chave1"));
            Assert.NotEqual(a, "segredo".Encrypt("chave2"));
            Assert.NotEqual("segredo", a);
            // The result must be valid Base64, or this call throws.
            Convert.FromBase64String(a);
            // An empty key is rejected.
            Assert.Throws<ArgumentException>(() => "x".Encrypt(""));
        }

        [Fact]
        public void Dates_SqlAndPortugueseTexts()
        {
            var d = new DateTime(2024, 3, 5, 14, 30, 9);
            Assert.Equal("20240305", d.ToSqlDate());
            // The SQL date has no separators. The date-time form is ISO 8601, with a T between
            // date and time and seconds included.
            Assert.Equal("2024-03-05T14:30:09", d.ToSqlDateTime());
            Assert.Equal("05-03-2024 14:30:09", d.To_ddmmyyyyhhmmss());
            Assert.Equal("05-03-2024", ((DateTime?)d).To_ddmmyyyy_ZeroPadded("--"));
            // A null date gives the fallback text passed in.
            Assert.Equal("--", ((DateTime?)null).To_ddmmyyyy_ZeroPadded("--"));
            Assert.Equal("Terça-Feira, 5 de Março de 2024", d.ToLongStringWithWeekDayPortuguese());
        }

        [Fact]
        public void Dates_TimeOfDayAndNextWeekday()
        {
            var d = new DateTime(2024, 3, 5, 8, 0, 0);                          // a Tuesday
            // The local d itself changes, so SetTimeTo takes the date by reference. An unparsable
            // time leaves it as it was.
            d.SetTimeTo("14:30");
            Assert.Equal(new DateTime(2024, 3, 5, 14, 30, 0), d);
            d.SetTimeTo("depois");
            Assert.Equal(new DateTime(2024, 3, 5, 14, 30, 0), d);
            // GetNext returns the same date when it already falls on the requested day. Otherwise
            // it moves forward to that day, so Tuesday the 5th gives Monday the 11th.
            Assert.Equal(new DateTime(2024, 3, 5), new DateTime(2024, 3, 5).GetNext(DayOfWeek.Tuesday));
            Assert.Equal(new DateTime(2024, 3, 11), new DateTime(2024, 3, 5).GetNext(DayOfWeek.Monday));
        }
    }
}
