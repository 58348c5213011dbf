/*
 * Tests workbook writing and reading built on NPOI. PretyXLS writes .xls and PretyXLS2007 writes
 * .xlsx from rows of Cell descriptions; the results go out as bytes or streams and are read back,
 * either through the Extensions and Utils readers into DataSets and DataTables or directly through
 * NPOI to inspect styles, formulas and merged regions. FillExcel fills a template's data rows, and
 * the sheet extensions ToDataTable and GetCells convert a sheet from a chosen header row or over a
 * range of rows and columns. The SheetReadingRules tests cover edge cases of those readers on
 * sheets built in memory.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;
using Xunit;

namespace ManageExcel.Tests
{
    public class JobTests
    {
        /// <summary>
        /// Writes the bytes to a temporary file with a random name and the given extension, for the
        /// readers that take a path.
        /// </summary>
        private static string Save(byte[] bytes, string ext)
        {
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ext);
            File.WriteAllBytes(path, bytes);
            return path;
        }

        [Fact]
        public void Xls_BuiltFromRows_ReadsBackBySheetAndHeader()
        {
            var xls = new PretyXLS();
            var rows = new List<PretyXLS.Cell[]>
            {
                new[] { new PretyXLS.Cell("Nome", 1, HSSFColor.Automatic.Index, HorizontalAlignment.Center), new PretyXLS.Cell("Turma", 1, HSSFColor.Yellow.Index, HorizontalAlignment.Center, 12) },
                new[] { new PretyXLS.Cell("Ana", 1, HSSFColor.Automatic.Index, HorizontalAlignment.Left), new PretyXLS.Cell("7A", 1, HSSFColor.Automatic.Index, HorizontalAlignment.Left) },
            };
            // The sheet is named "Alunos: 2024/25" but reads back as "Alunos 202425": the colon
            // and slash, which Excel forbids in sheet names, are dropped.
            xls.AddSheet(rows, "Alunos: 2024/25", 10, 0);

            var set = Extensions.ExportToDataSet(Save(xls.AsByteArray(), ".xls"));

            // The first written row becomes the column names and the second the only data row.
            var table = Assert.Single(set.Tables.Cast<DataTable>());
            Assert.Equal("Alunos 202425", table.TableName);
            Assert.Equal(new[] { "Nome", "Turma" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(new object[] { "Ana", "7A" }, Assert.Single(table.Rows.Cast<DataRow>()).ItemArray);
            // Every cell here has a span of 1, so the .xls workbook has no merged regions.
            Assert.Equal(0, new NPOI.HSSF.UserModel.HSSFWorkbook(new MemoryStream(xls.AsByteArray())).GetSheetAt(0).NumMergedRegions);
        }

        [Fact]
        public void Xlsx_WithFormula_ReadsBackEvaluatedValueAndFormats()
        {
            // The formula refers to no cell: under Mono, NPOI 2.4.1's evaluator fails at random on
            // formulas that do (negative hash codes in FormulaCellCacheEntrySet).
            var xlsx = new PretyXLS2007();
            // Name as spelled in the API.
            xlsx.CreatSingleShet("Contas");
            xlsx.AddRow(new[]
            {
                new PretyXLS2007.Cell("2", 1, HSSFColor.Automatic.Index, HorizontalAlignment.Right),
                new PretyXLS2007.Cell("4", 1, HSSFColor.Automatic.Index, HorizontalAlignment.Right, false, true),
                new PretyXLS2007.Cell("SUM(2,3.5)*2", 2, HSSFColor.Automatic.Index, HorizontalAlignment.Right, true, false) { ShowBorders = true },
            }, 10, 0);
            // Evaluating stores each formula's result in the workbook, so the read below sees the
            // computed value and not only the formula.
            xlsx.EvaluateAllFormulaCells();

            var sheet = Utils.LoadExcel(new MemoryStream(xlsx.AsByteArray())).GetSheet("Contas");

            var row = sheet.GetRow(0);
            // The text "2" was written as a number, so it reads back as numeric 2.
            Assert.Equal(2, row.GetCell(0).NumericCellValue);
            // The flags on the second cell give it this two-decimal currency format.
            Assert.Equal("#,##0.00\\ _€", row.GetCell(1).CellStyle.GetDataFormatString());
            Assert.Equal("SUM(2,3.5)*2", row.GetCell(2).CellFormula);
            // SUM(2,3.5) is 5.5, and times 2 gives 11.
            Assert.Equal(11, row.GetCell(2).NumericCellValue);
            Assert.Equal(BorderStyle.Thin, row.GetCell(2).CellStyle.BorderLeft);
            // The third cell starts in column C and spans 2, so it merges C1:D1.
            Assert.Equal("C1:D1", sheet.GetMergedRegion(0).FormatAsString());
        }

        [Fact]
        public void Xlsx_RowsAtAnIndexWithBoldAndVerticalAlignment_ReadBackFromAStreamWithOrWithoutHeader()
        {
            var xlsx = new PretyXLS2007();
            xlsx.CreatSingleShet("Docentes");
            xlsx.AddRow(new[] { new PretyXLS2007.Cell("Nome", 1, 31, HorizontalAlignment.Center, VerticalAlignment.Center, 12, true) { Bold = true } }, 14);
            // rowIndex 2 places this row at index 2 and leaves index 1 empty; width 30 sets the
            // column width.
            xlsx.AddRow(new[] { new PretyXLS2007.Cell("Ana", hAlign: HorizontalAlignment.Left, width: 30) }, rowIndex: 2);

            // Read without a header row, every row is data, including the empty one between them.
            var rows = xlsx.AsStream().ExportToDataTables(false).Single();
            var withHeader = xlsx.AsStream().ExportFirstSheetToDataTable(true);

            // The empty row at index 1 reads as null in the first column.
            Assert.Equal(new[] { "Nome", null, "Ana" }, rows.Rows.Cast<DataRow>().Select(r => r[0] as string));
            Assert.Equal("Docentes", rows.TableName);
            Assert.Equal("Nome", withHeader.Columns[0].ColumnName);
            var sheet = Utils.LoadExcel(xlsx.AsStream()).GetSheet("Docentes");
            var style = sheet.GetRow(0).GetCell(0).CellStyle;
            Assert.True(style.GetFont(sheet.Workbook).IsBold);
            Assert.Equal(VerticalAlignment.Center, style.VerticalAlignment);
            // NPOI measures column width in 1/256 of a character, so a width of 30 is 7680.
            Assert.Equal(30 * 256, sheet.GetColumnWidth(0));
        }

        [Fact]
        public void FillExcel_KeepsTemplateHeaderAndReplacesAllOldRows()
        {
            var template = new XSSFWorkbook();
            var sheet = template.CreateSheet("Modelo");
            sheet.CreateRow(0).CreateCell(0).SetCellValue("Aluno");
            sheet.GetRow(0).CreateCell(1).SetCellValue("Nota");
            for (int i = 1; i <= 3; i++)
                sheet.CreateRow(i).CreateCell(0).SetCellValue("antigo" + i);
            var stream = new MemoryStream();
            template.Write(stream);

            // Fills the template with two rows of values; the test checks that the header stays
            // and the three old rows are gone.
            var bytes = Utils.FillExcel(new List<List<object>> { new List<object> { "Ana", 15 }, new List<object> { "Rui", 12 } }, new MemoryStream(stream.ToArray()));

            var table = Extensions.ExportFirstSheetToDataTable(Save(bytes, ".xlsx"));
            Assert.Equal("Modelo", table.TableName);
            Assert.Equal(new[] { "Aluno", "Nota" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            // Only the two new rows remain, so "antigo1" to "antigo3" were replaced, and numbers
            // come back as text, joined as "Ana|15".
            Assert.Equal(new[] { "Ana|15", "Rui|12" }, table.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)));
        }

        [Fact]
        public void ToDataTable_ReadsRowsBelowTheHeaderRowByCellType()
        {
            var wb = new XSSFWorkbook();
            var sheet = wb.CreateSheet("Pauta");
            sheet.CreateRow(0).CreateCell(0).SetCellValue("Título ignorado");
            var header = sheet.CreateRow(1);
            // The header is trimmed and the repeated "Nota" is renamed, as asserted below.
            var names = new[] { " Nome ", "Nota", "Nota", "Aprovado", "Total" };
            for (int i = 0; i < names.Length; i++)
                header.CreateCell(i).SetCellValue(names[i]);
            // Row 2 is never created, so the sheet has a gap between header and data.
            var data = sheet.CreateRow(3);
            data.CreateCell(0).SetCellValue("Ana");
            data.CreateCell(1).SetCellValue(12);
            data.CreateCell(2, CellType.Blank);
            data.CreateCell(3).SetCellValue(true);
            data.CreateCell(4).SetCellFormula("B4*2");

            // Row 1 is the header; row 0 above it is ignored and the missing row 2 gives no data
            // row.
            var table = sheet.ToDataTable(1);

            Assert.Equal("Pauta", table.TableName);
            Assert.Equal(new[] { "Nome", "Nota", "Nota1", "Aprovado", "Total" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            var row = Assert.Single(table.Rows.Cast<DataRow>());
            // Every value is read as text by cell type: a number as "12", a blank cell as
            // "[null]", a boolean as "True", and a formula as its text with a leading "=".
            Assert.Equal(new object[] { "Ana", "12", "[null]", "True", "=B4*2" }, row.ItemArray);
        }
    }

    /// <summary>
    /// Edge cases of ToDataTable and GetCells on small sheets built in memory.
    /// </summary>
    public class SheetReadingRules
    {
        /// <summary>
        /// Builds a sheet of text cells; a null entry creates no cell, which leaves a gap in that
        /// row.
        /// </summary>
        private static ISheet Sheet(params string[][] rows)
        {
            var sheet = new XSSFWorkbook().CreateSheet("S");
            for (int r = 0; r < rows.Length; r++)
            {
                var row = sheet.CreateRow(r);
                for (int c = 0; c < rows[r].Length; c++)
                    if (rows[r][c] != null)
                        row.CreateCell(c).SetCellValue(rows[r][c]);
            }
            return sheet;
        }

        [Fact]
        public void EmptySheet_GivesNoColumnsNoRowsAndNoCells()
        {
            var sheet = Sheet();

            var table = sheet.ToDataTable(0);

            Assert.Equal(0, table.Columns.Count);
            Assert.Equal(0, table.Rows.Count);
            // With no rows at all, GetCells returns an empty list rather than failing.
            Assert.Empty(sheet.GetCells(0, 0));
        }

        [Fact]
        public void HeaderWithGap_NamesOnlyTheCellsThatExist()
        {
            var sheet = Sheet(new[] { "A", null, "C" }, new[] { "1", "2" }, new[] { "1", "2", "3" });

            // The header has cells only in columns 0 and 2, so the table gets two columns; the
            // third row's three cells overflow them and the read throws.
            Assert.Throws<IndexOutOfRangeException>(() => sheet.ToDataTable(0));

            sheet.RemoveRow(sheet.GetRow(2));
            var table = sheet.ToDataTable(0);
            Assert.Equal(new[] { "A", "C" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            // Values fill the columns by position, so the "2" from column 1 lands under the column
            // named "C".
            Assert.Equal(new object[] { "1", "2" }, Assert.Single(table.Rows.Cast<DataRow>()).ItemArray);
        }

        [Fact]
        public void MissingCellInDataRow_IsNull()
        {
            var table = Sheet(new[] { "A", "B", "C" }, new[] { "1", null, "3" }).ToDataTable(0);

            // A cell missing inside a data row becomes DBNull.
            Assert.Equal(new object[] { "1", DBNull.Value, "3" }, Assert.Single(table.Rows.Cast<DataRow>()).ItemArray);
        }

        [Fact]
        public void GetCells_SkipsMissingCellsClampsRowsAndEachRowsColumns()
        {
            var sheet = Sheet(new[] { "a", "b" }, new[] { "c", null, "e", "f" }, new[] { "g", "h", "i" });
            Func<List<ICell>, string> text = cells => string.Join(" ", cells.Select(c => c.StringCellValue));

            // With starting row and column 0, all cells are returned row by row and the missing
            // cell in row 1 is skipped.
            Assert.Equal("a b c e f g h i", text(sheet.GetCells(0, 0)));
            // Column 1 from row 0 onward: "b", nothing for the missing cell in row 1, then "h".
            Assert.Equal("b h", text(sheet.GetCellsFromColumn(1, 0)));
            // Row 1 from column 1 onward gives "e f", skipping the missing cell.
            Assert.Equal("e f", text(sheet.GetCellsFromRow(1, 1)));
            // As the asserts show, the arguments act as first row, last row, first column, last
            // column; last row 99 is clamped to the sheet's last row, and a null last column runs
            // to each row's own end.
            Assert.Equal("g h i", text(sheet.GetCells(2, 99, 0, null)));
            // When the last row comes before the first, the range is empty.
            Assert.Empty(sheet.GetCells(2, 1, 0, null));
            // Likewise, a last column before the first column gives nothing.
            Assert.Empty(sheet.GetCells(0, 2, 1, 0));
        }
    }
}
