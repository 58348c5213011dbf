/*
 * Builds a legacy .xls workbook in memory with NPOI's HSSF classes and returns it as bytes. The
 * constructor sets document summary fields and overwrites some palette entries. After that, sheets
 * are added either from jagged arrays of Cell descriptions, which may span columns, or from a
 * DataTable with a filled header and optional alternating row fill. Cell styles for Cell input are
 * cached by font size, colour index and alignment, so repeated combinations share one workbook
 * style. CreatSingleShet must run before AddRow or SetColumnSize, because both use the sheet it
 * stores.
 */
namespace ManageExcel
{
    using MilaLia.Core.Extensions;
    using NPOI.HPSF;
    using NPOI.HSSF.UserModel;
    using NPOI.HSSF.Util;
    using NPOI.SS.UserModel;
    using NPOI.SS.Util;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;

    public class PretyXLS
    {
        /// <summary>
        /// This field is set only by CreatSingleShet and used only by AddRow and SetColumnSize. The
        /// AddSheet and AddShet methods create separate sheets and never touch it.
        /// </summary>
        private ISheet sheet;
        private HSSFPalette palette;
        private HSSFWorkbook hssfworkbook = new HSSFWorkbook();
        /// <summary>
        /// This is the style cache read and filled by GetCellStyte. It keeps the number of style
        /// records in the workbook down when many cells share a look.
        /// </summary>
        private List<MyCellStyles> UsedStyles = new List<MyCellStyles>();

        public PretyXLS()
        {
            DocumentSummaryInformation documentSummaryInformation = PropertySetFactory.CreateDocumentSummaryInformation();
            documentSummaryInformation.Company = "Example Company";
            this.hssfworkbook.DocumentSummaryInformation = documentSummaryInformation;
            SummaryInformation information2 = PropertySetFactory.CreateSummaryInformation();
            information2.Subject = "Example Company";
            this.hssfworkbook.SummaryInformation = information2;
            // The palette belongs to the whole workbook, so the overrides apply to every sheet
            // added later.
            this.palette = this.hssfworkbook.GetCustomPalette();
            this.SetColorsPalete();
        }

        public void CreatSingleShet(string shetName)
        {
            // Each call replaces the stored sheet. Earlier sheets stay in the workbook but can no
            // longer be reached by AddRow.
            this.sheet = this.hssfworkbook.CreateSheet(ToSafeSheetName(shetName));
        }

        public void AddRow(Cell[] celulas, int fontSize, int collbegin)
        {
            // On a fresh sheet LastRowNum is 0, so the first AddRow writes to index 1 and later
            // calls write to 2, 3 and so on.
            int rowIndex = this.sheet.LastRowNum + 1;
            IRow row = this.sheet.CreateRow(rowIndex);
            int column = collbegin;
            foreach (Cell cell in celulas)
            {
                ICell cell2 = row.CreateCell(column);
                cell2.SetCellValue(cell.Value);
                // A FontSize of 0 on the Cell, which the four-argument Cell constructor leaves in
                // place, falls back to the fontSize argument.
                cell2.CellStyle = this.GetCellStyte((cell.FontSize == 0) ? fontSize : cell.FontSize, cell.ColorIndex, cell.CellAlign);
                if (cell.CollSpan > 1)
                {
                    // A span of 3 starting at column 2 merges columns 2 to 4. A span of 1 merges
                    // nothing.
                    this.sheet.AddMergedRegion(new CellRangeAddress(rowIndex, rowIndex, column, (column + cell.CollSpan) - 1));
                }
                // The next cell starts after the full span, so spanned columns get no cells of
                // their own.
                column += cell.CollSpan;
            }
        }

        public void AddShet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin)
        {
            // This one-letter-different overload starts at row 1, while AddSheet with the same
            // parameters starts at row 0.
            this.AddSheet(celulas, shetName, fontSize, collbegin, 1);
        }

        public void AddSheet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin)
        {
            this.AddSheet(celulas, shetName, fontSize, collbegin, 0);
        }

        public void AddSheet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin, int startRowIndex)
        {
            ISheet sheet = this.hssfworkbook.CreateSheet(ToSafeSheetName(shetName));
            int rowIndex = startRowIndex;
            foreach (Cell[] cellArray in celulas)
            {
                // Each array becomes one row, placed consecutively from startRowIndex. Every row
                // begins at column collbegin.
                IRow row = sheet.CreateRow(rowIndex);
                int column = collbegin;
                foreach (Cell cell in cellArray)
                {
                    ICell cell2 = row.CreateCell(column);
                    cell2.SetCellValue(cell.Value);
                    cell2.CellStyle = this.GetCellStyte((cell.FontSize == 0) ? fontSize : cell.FontSize, cell.ColorIndex, cell.CellAlign);
                    if (cell.CollSpan > 1)
                    {
                        sheet.AddMergedRegion(new CellRangeAddress(rowIndex, rowIndex, column, (column + cell.CollSpan) - 1));
                    }
                    column += cell.CollSpan;
                }
                rowIndex++;
            }
        }

        public void AddShet(DataTable dt, short headerRowColorIndex, short alternateRowColorIndex)
        {
            // A blank or whitespace TableName falls back to a fixed sheet name.
            this.AddShet(dt, headerRowColorIndex, alternateRowColorIndex, string.IsNullOrWhiteSpace(dt.TableName) ? "Nova folha" : dt.TableName, true);
        }

        public void AddShet(DataTable dt, short headerRowColorIndex, short alternateRowColorIndex, string sheetName, bool withAltColor = true)
        {
            ISheet sheet = this.hssfworkbook.CreateSheet(ToSafeSheetName(sheetName));
            sheet.HorizontallyCenter = true;
            sheet.VerticallyCenter = true;
            sheet.DisplayGridlines = true;
            sheet.IsPrintGridlines = true;
            sheet.CreateRow(sheet.LastRowNum);
            int count = dt.Columns.Count;
            // Two styles are created for each call and are not cached, so every DataTable sheet
            // adds both to the workbook.
            ICellStyle style = this.hssfworkbook.CreateCellStyle();
            style.FillForegroundColor = headerRowColorIndex;
            style.FillPattern = FillPattern.SolidForeground;
            ICellStyle style2 = this.hssfworkbook.CreateCellStyle();
            style2.FillForegroundColor = alternateRowColorIndex;
            style2.FillPattern = FillPattern.SolidForeground;
            // The header row is index 0, with one filled cell per DataTable column holding the
            // column name.
            IRow row = sheet.CreateRow(0);
            for (int i = 0; i < count; i++)
            {
                ICell cell = row.CreateCell(i);
                cell.SetCellValue(dt.Columns[i].ColumnName);
                cell.CellStyle = style;
            }
            int dataRowNumber = 1;
            foreach (DataRow row2 in dt.Rows)
            {
                IRow row3 = sheet.CreateRow(sheet.LastRowNum + 1);
                // Data rows are counted from 1, so only even-numbered ones get the alternate fill:
                // the first data row has parity 1 and no fill, the second has parity 0 and is
                // filled.
                int rowParity = dataRowNumber % 2;
                for (int j = 0; j < count; j++)
                {
                    ICell cell2 = row3.CreateCell(j);
                    // Every value is written as text through ToString, and a DBNull value gives an
                    // empty string.
                    cell2.SetCellValue(row2[j].ToString());
                    if (withAltColor && (rowParity == 0))
                    {
                        cell2.CellStyle = style2;
                    }
                }
                dataRowNumber++;
            }
            // Auto-sizing runs after all rows are written, so widths fit the longest content.
            for (int k = 0; k < count; k++)
            {
                sheet.AutoSizeColumn(k);
            }
        }

        private ICellStyle GetCellStyte(int fontSize, short npoiIndex, HorizontalAlignment ha)
        {
            // The cache is searched in order, and a style is reused only when all three of font
            // size, colour index and alignment match.
            MyCellStyles style = Enumerable.FirstOrDefault<MyCellStyles>(UsedStyles, s => ((s.FontSize == fontSize) && (s.ColorIndex == npoiIndex)) && (s.HAlignment == ha));
            if (style == null)
            {
                ICellStyle style2 = this.hssfworkbook.CreateCellStyle();
                // The Automatic colour index means no fill. Any other index gets a solid fill in
                // that palette colour.
                if (HSSFColor.Automatic.Index != npoiIndex)
                {
                    style2.FillForegroundColor = npoiIndex;
                    style2.FillPattern = FillPattern.SolidForeground;
                }
                style2.Alignment = ha;
                IFont font = this.hssfworkbook.CreateFont();
                // FontHeight is in twentieths of a point, so a font size of 11 becomes 220.
                font.FontHeight = 20 * fontSize;
                style2.SetFont(font);
                this.UsedStyles.Add(new MyCellStyles { 
                    ColorIndex = npoiIndex,
                    HAlignment = ha,
                    FontSize = fontSize,
                    Style = style2
                });
                return style2;
            }
            return style.Style;
        }

        public byte[] AsByteArray()
        {
            using (MemoryStream stream = new MemoryStream())
            {
                // The whole workbook, with all sheets added so far, is serialized. The returned
                // array is a copy of the stream's contents.
                this.hssfworkbook.Write(stream);
                return stream.ToArray();
            }
        }

        private void SetColorsPalete()
        {
            // Thirteen palette slots are overwritten with fixed RGB values. Any colour index
            // passed to a style that matches one of these slots shows the new colour.
            this.palette.SetColorAtIndex(14, 0xff, 0x99, 0x99);
            this.palette.SetColorAtIndex(12, 0x66, 0xb2, 0xff);
            this.palette.SetColorAtIndex(20, 0xcc, 0x99, 0xff);
            this.palette.SetColorAtIndex(0x11, 0x99, 0xff, 0x99);
            this.palette.SetColorAtIndex(9, 0xff, 0xff, 0xff);
            this.palette.SetColorAtIndex(0x36, 0x80, 0x80, 0x80);
            this.palette.SetColorAtIndex(13, 0xff, 0xff, 0);
            this.palette.SetColorAtIndex(10, 0xff, 0x33, 0x33);
            this.palette.SetColorAtIndex(0x35, 0xcc, 0x66, 0);
            this.palette.SetColorAtIndex(0x39, 0xcc, 0xff, 0xcc);
            this.palette.SetColorAtIndex(0x3e, 0x99, 0x4c, 0);
            this.palette.SetColorAtIndex(0x2a, 0xcc, 0xe2, 0xc6);
            this.palette.SetColorAtIndex(0x30, 0xeb, 240, 0xf3);
        }

        public void SetColumnSize(int col_index, int colWidth)
        {
            // This applies only to the sheet stored by CreatSingleShet. NPOI measures width in
            // 1/256 of a character.
            this.sheet.SetColumnWidth(col_index, colWidth);
        }

        internal static string ToSafeSheetName(string originalName)
        {
            // The characters passed to RemovePieces are those Excel does not allow in sheet names.
            return originalName.RemovePieces(new char[] { '*', ':', '/', '?', ']', '[', '\\' });
        }

        /// <summary>
        /// Describes one cell for AddRow and AddSheet: its text, how many columns it spans, its
        /// fill colour index, its alignment, and a font size where 0 means the caller's default.
        /// </summary>
        public class Cell
        {
            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, int fontSize)
            {
                this.CollSpan = collSpan;
                this.Value = val;
                this.ColorIndex = colorIndex;
                this.CellAlign = cellAlign;
                this.FontSize = fontSize;
            }

            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign)
            {
                this.CollSpan = collSpan;
                this.Value = val;
                this.ColorIndex = colorIndex;
                this.CellAlign = cellAlign;
            }

            public int CollSpan { get; set; }

            public string Value { get; set; }

            public short ColorIndex { get; set; }

            public HorizontalAlignment CellAlign { get; set; }

            public int FontSize { get; set; }
        }

        /// <summary>
        /// Each cache entry pairs the three style keys with the workbook style created for them.
        /// </summary>
        private class MyCellStyles
        {
            public int FontSize { get; set; }

            public short ColorIndex { get; set; }

            public HorizontalAlignment HAlignment { get; set; }

            public ICellStyle Style { get; set; }
        }
    }
}
