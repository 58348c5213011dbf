/*
 * Tests the conversion helpers: As converts text, numbers, nulls, DBNull and enums to a target
 * type and falls back to a default when conversion fails. GetDescription and Enums.AsDataTable
 * read an enum's Description attribute, falling back to its name, and FirstCell and Try read a
 * table cell or dictionary entry with a default.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Collections.Generic;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Collections;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class ConversionTests
    {
        [Fact]
        public void As_ConvertsTextAndNumbers()
        {
            Assert.Equal(12, "12".As<int>());
            Assert.Equal(7, " 7\r\n".As<int>());          // a line read from a file
            Assert.Equal(4.0m, 4.As<decimal>());
            // A decimal converts down to int.
            Assert.Equal(3, 3.0m.As<int>());
            Assert.Equal("15", 15.As<string>());
            Assert.Equal(5, "5".As<int?>());
            // The text "1" counts as true.
            Assert.True("1".As<bool>());
            Assert.False("false".As<bool>());
        }

        [Fact]
        public void As_GivesTheDefaultWhenTheValueDoesNotConvert()
        {
            // Without a given default, a failed conversion gives default(T), here 0.
            Assert.Equal(0, "abc".As<int>());
            // The default argument also fixes the target type, here int.
            Assert.Equal(9, "abc".As(9));
            Assert.Equal(9, ((object)null).As(9));
            Assert.Equal(9, DBNull.Value.As(9));
            Assert.Equal("0.0.0.0", ((string)null).As("0.0.0.0"));
            Assert.Null(((object)null).As<string>());
            Assert.Equal(0, "99999999999".As<int>());        // overflow
            // A failed conversion to a nullable type gives null instead of 0.
            Assert.Null("x".As<int?>());
        }

        [Fact]
        public void As_ReadsEnumsFromNumberOrName()
        {
            // Enums convert from a number, from numeric text, from a name in any case, and fall
            // back to the default for an unknown name.
            Assert.Equal(AppItem.Profissional, 1.As<AppItem>());
            Assert.Equal(AppItem.EnsinoBasico, "2".As<AppItem>());
            Assert.Equal(BdItem.Ident, "ident".As<BdItem>());
            Assert.Equal(AppItem.none, "no such app".As(AppItem.none));
        }

        /// <summary>
        /// Described has a Description attribute and Plain has none, to test the fallback to the
        /// member name.
        /// </summary>
        private enum Sample
        {
            [Description("Com descrição")] Described,
            Plain
        }

        [Fact]
        public void GetDescription_GivesTheDescriptionOrTheName()
        {
            Assert.Equal("Com descrição", Sample.Described.GetDescription());
            Assert.Equal("Plain", Sample.Plain.GetDescription());
            Assert.Equal("Inovar", AppItem.Inovar.GetDescription());
            Assert.Equal("application/pdf", Enums.GetDescription(DownloadContentType.PDF));
            // An undefined enum value gives its number as text.
            Assert.Equal("17", ((Sample)17).GetDescription());
        }

        [Fact]
        public void AsDataTable_ListsKeyAndDescription()
        {
            // One row per member, with the numeric value under "Key" and the description or name
            // under "Value".
            var dt = Enums.AsDataTable<Sample>();
            Assert.Equal(2, dt.Rows.Count);
            Assert.Equal(0, dt.Rows[0]["Key"]);
            Assert.Equal("Com descrição", dt.Rows[0]["Value"]);
            Assert.Equal("Plain", dt.Rows[1]["Value"]);
        }

        [Fact]
        public void FirstCell_And_Try_FallBackToTheDefault()
        {
            var dt = new DataTable();
            dt.Columns.Add("N", typeof(object));
            // With no rows, the default is returned.
            Assert.Equal(-1, dt.FirstCell(-1));                 // no row
            dt.Rows.Add(DBNull.Value);
            Assert.Equal("", dt.FirstCell(""));                 // null cell
            dt.Rows[0]["N"] = "3";
            Assert.Equal(3, dt.FirstCell(0));
            // Try converts the named column to the default's type; a missing column gives the
            // default.
            Assert.Equal(3, dt.Rows[0].Try("N", 0));
            Assert.Equal(8, dt.Rows[0].Try("Missing", 8));

            var d = new Dictionary<string, string> { { "a", "x" } };
            // Try on a dictionary gives the value for a present key and the default for an absent
            // one.
            Assert.Equal("x", d.Try("a", "?"));
            Assert.Equal("?", d.Try("b", "?"));
        }
    }
}
