/*
 * Tests the DataTable and DataRow extensions in MilaLia.Core.Extensions.Data. The Table helper
 * builds an untyped Id column and a string Nome column so rows can mix numbers, numeric text,
 * other text and nulls. The tests cover distinct values, per-row column lists, text reads with
 * Try, filling nulls with UnNullify, sorting, conversion to dictionaries and typed lists, CSV
 * output, and writing an Excel XML workbook to a stream.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using MilaLia.Core.Extensions.Data;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class DataTableTests
    {
        /// <summary>
        /// Id is typed object so a row can hold an int, numeric text, other text or DBNull.
        /// </summary>
        private static DataTable Table(params object[][] rows)
        {
            var dt = new DataTable();
            dt.Columns.Add("Id", typeof(object));
            dt.Columns.Add("Nome", typeof(string));
            foreach (var r in rows) dt.Rows.Add(r);
            return dt;
        }

        [Fact]
        public void Distinct_KeepsFirstOrderAndLeavesOutNullsAndNonNumbers()
        {
            var dt = Table(new object[] { 3, "c" }, new object[] { "1", "a" }, new object[] { 3, "c" }, new object[] { DBNull.Value, "x" }, new object[] { "abc", "y" });
            // Read as int, 3 and "1" give 3 and 1; the repeated 3 is dropped, and DBNull and
            // "abc", which do not convert, are left out.
            Assert.Equal(new[] { 3, 1 }, dt.Distinct("Id"));
            Assert.Equal(new[] { 3, 1 }, dt.Distinct());                       // the first column
            // Read as string, "abc" is kept, but DBNull is still left out.
            Assert.Equal(new[] { "3", "1", "abc" }, dt.Distinct<string>());
            Assert.Equal(new[] { "c", "a", "x", "y" }, DataTables.Distinct<string>(dt, "Nome"));
        }

        [Fact]
        public void ColumnAsList_GivesOneValuePerRow()
        {
            var dt = Table(new object[] { 3, "c" }, new object[] { DBNull.Value, null }, new object[] { 3, "c" });
            // Unlike Distinct, one value per row with repeats kept; DBNull becomes default(int),
            // 0.
            Assert.Equal(new[] { 3, 0, 3 }, dt.ColumnAsList());
            Assert.Equal(new[] { "c", null, "c" }, dt.ColumnAsList<string>("Nome"));
        }

        [Fact]
        public void TryWithoutType_GivesTheText()
        {
            var dt = Table(new object[] { 7, null });
            // Without a type, Try gives the cell as text; a null cell and a missing column both
            // give an empty string.
            Assert.Equal("7", dt.Rows[0].Try("Id"));
            Assert.Equal("", dt.Rows[0].Try("Nome"));                          // null cell
            Assert.Equal("", DataRows.Try(dt.Rows[0], "Missing"));
        }

        [Fact]
        public void UnNullify_FillsNullsAsIsnullWould()
        {
            var dt = new DataTable();
            dt.Columns.Add("N", typeof(int));
            dt.Columns.Add("D", typeof(decimal));
            dt.Columns.Add("B", typeof(bool));
            dt.Columns.Add("S", typeof(string));
            dt.Columns.Add("Dt", typeof(DateTime));
            dt.Columns.Add("G", typeof(Guid));
            dt.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value);
            // A read-only column is still filled, and it is read-only again afterwards.
            dt.Columns["N"].ReadOnly = true;

            // With these arguments, numbers become 0, booleans false and strings "-", while date
            // and Guid columns stay null.
            dt.UnNullify("-", false);
            var r = dt.Rows[0];
            Assert.Equal(0, r["N"]);
            Assert.Equal(0m, r["D"]);
            Assert.Equal(false, r["B"]);
            Assert.Equal("-", r["S"]);
            Assert.True(r.IsNull("Dt"));                                       // dates left alone
            Assert.True(r.IsNull("G"));
            Assert.True(dt.Columns["N"].ReadOnly);

            // The call with no arguments also fills dates, with 1 January 1900.
            dt.UnNullify();
            Assert.Equal(new DateTime(1900, 1, 1), r["Dt"]);
            Assert.Equal("-", r["S"]);                                          // only nulls change
        }

        [Fact]
        public void Sort_OrdersByTheColumnsGiven()
        {
            var dt = Table(new object[] { 2, "b" }, new object[] { 1, "b" }, new object[] { 3, "a" });
            // Ascending on Nome then Id: "a" gives Id 3 first, then "b" with Ids 1 and 2; with
            // false the order reverses to 2, 1, 3.
            Assert.Equal(new object[] { 3, 1, 2 }, dt.Sort("Nome, Id").ToTable().Rows.Cast<DataRow>().Select(r => r["Id"]));
            Assert.Equal(new object[] { 2, 1, 3 }, dt.Sort("Nome, Id", false).ToTable().Rows.Cast<DataRow>().Select(r => r["Id"]));
        }

        [Fact]
        public void ToDictionary_LastRowWinsAndNullKeysAreLeftOut()
        {
            // Keys convert to int, so "1" overwrites 1 and its value "b" wins; the DBNull key is
            // skipped, leaving 2 entries.
            var dt = Table(new object[] { 1, "a" }, new object[] { DBNull.Value, "x" }, new object[] { "1", "b" }, new object[] { 2, null });
            var d = dt.ToDictionary("Id", "Nome");
            Assert.Equal(2, d.Count);
            Assert.Equal("b", d[1]);
            Assert.Null(d[2]);
            // The call without column names uses the first column as key and the second as value.
            Assert.Equal("a", Table(new object[] { "k", "a" }).ToDictionary<string, string>()["k"]);
        }

        /// <summary>
        /// Id defaults to -1 to show whether a null cell overwrites it; nome is a lowercase field,
        /// to show that fields are set too and names match in any case.
        /// </summary>
        public class Linha
        {
            public int Id { get; set; } = -1;
            public string nome;
            public DateTime? Data { get; set; }
        }

        [Fact]
        public void ToTypedList_SetsMembersByColumnNameInAnyCase()
        {
            var dt = Table(new object[] { "5", "Ana" }, new object[] { DBNull.Value, "Rui" });
            dt.Columns.Add("DATA", typeof(string));
            dt.Columns.Add("Extra", typeof(int));
            dt.Rows[0]["DATA"] = "2024-03-05";

            // Text converts to each member's type: "5" to int and "2024-03-05" to DateTime?; the
            // Extra column has no matching member and is ignored.
            var list = dt.ToTypedList<Linha>();
            Assert.Equal(5, list[0].Id);
            Assert.Equal("Ana", list[0].nome);
            Assert.Equal(new DateTime(2024, 3, 5), list[0].Data);
            // Null cells leave the members as the new object set them, so Id stays -1 and Data
            // null.
            Assert.Equal(-1, list[1].Id);                                       // null keeps what T set
            Assert.Null(list[1].Data);
        }

        [Fact]
        public void ToCsv_QuotesWhatNeedsIt()
        {
            var dt = Table(new object[] { 1, "Silva, Ana" }, new object[] { 2, "O \"Rui\"" });
            // Fields with a comma or a quote are quoted and inner quotes are doubled; every line,
            // the last one included, ends with CRLF.
            Assert.Equal("Id,Nome\r\n1,\"Silva, Ana\"\r\n2,\"O \"\"Rui\"\"\"\r\n", dt.ToCsv(true));
            // With false, the header line is left out.
            Assert.Equal("1,\"Silva, Ana\"\r\n2,\"O \"\"Rui\"\"\"\r\n", DataTables.ToCsv(dt, false));
        }

        [Fact]
        public void ToExcelStream_WritesAWorkbookAndLeavesTheStreamAtItsEnd()
        {
            var dt = Table(new object[] { 1.5, "Ana" }, new object[] { new DateTime(2024, 3, 5), null });
            var stream = new MemoryStream();
            dt.ToExcelStream(stream);
            // The stream is left at its end, so a caller must rewind it before reading; ToArray
            // below ignores the position.
            Assert.Equal(stream.Length, stream.Position);

            // This namespace is the Excel 2003 XML Spreadsheet format.
            XNamespace ss = "urn:schemas-microsoft-com:office:spreadsheet";
            var rows = XDocument.Parse(System.Text.Encoding.UTF8.GetString(stream.ToArray())).Descendants(ss + "Row").ToList();
            // One header row plus one row for each of the two data rows.
            Assert.Equal(3, rows.Count);
            Assert.Equal(new[] { "Id", "Nome" }, rows[0].Elements().Select(c => c.Value));
            var number = rows[1].Descendants(ss + "Data").First();
            // Numbers are written with Type "Number" and dates with "DateTime", per cell.
            Assert.Equal("Number", (string)number.Attribute(ss + "Type"));
            Assert.Equal("1.5", number.Value);
            Assert.Equal("DateTime", (string)rows[2].Descendants(ss + "Data").First().Attribute(ss + "Type"));
            Assert.Empty(rows[2].Elements().Last().Elements());                // null cell
        }
    }
}
