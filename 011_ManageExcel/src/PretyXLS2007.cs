/*
 * Builds .xlsx workbooks with NPOI from rows of Cell descriptors or from a DataTable, then turns
 * them into bytes. The public sheet field is the target of AddRow and SetColumnSize. It is set by
 * CreatSingleShet or by the workbook-wrapping constructor, so one of those must run before AddRow.
 * AddSheet and the DataTable AddShet create new sheets in a local variable and leave that field
 * unchanged. Every Cell gets its style from GetCellStyte, which caches styles in UsedStyles so
 * that cells with equal formatting share one ICellStyle. AsByteArray is the last step: it writes
 * the workbook as it stands at that moment.
 */
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using MilaLia.Core.Extensions;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.POIFS.FileSystem;
using NPOI.SS.Formula;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace ManageExcel
{
    public partial class PretyXLS2007
    {
        /// <summary>
        /// Despite its name this is an XSSF (.xlsx) workbook; every sheet, style, font and data
        /// format in this class is created from it.
        /// </summary>
        private XSSFWorkbook hssfworkbook = new XSSFWorkbook();
        public ISheet sheet;
        /// <summary>
        /// Palette taken from a separate HSSFWorkbook created only for this purpose;
        /// SetColorsPalete writes its RGB values into this palette.
        /// </summary>
        private HSSFPalette palette;
        /// <summary>
        /// Cache of the styles created so far, searched linearly by GetCellStyte; entries are only
        /// added, one for each distinct combination of attributes.
        /// </summary>
        private List<MyCellStyles> UsedStyles = new List<MyCellStyles>();

        public PretyXLS2007()
        {
            // Sets the Creator field of the document's core properties.
            var dsi = hssfworkbook.GetProperties();
            dsi.CoreProperties.Creator = "MilaLia";
            palette = new HSSFWorkbook().GetCustomPalette();
            SetColorsPalete();
        }

        public PretyXLS2007(XSSFWorkbook wb)
        {
            hssfworkbook = new XSSFWorkbook();
            UsedStyles = new List<MyCellStyles>();
           
            hssfworkbook = wb;
            // Targets the first sheet of the given workbook, so AddRow can append to it right
            // away.
            sheet = hssfworkbook.GetSheetAt(0);
            palette = new HSSFWorkbook().GetCustomPalette();
            SetColorsPalete();
        }

        public void CreatSingleShet(string shetName)
        {
            sheet = hssfworkbook.CreateSheet(PretyXLS.ToSafeSheetName(shetName));
        }

        /// <summary>
        /// Hands the characters Excel does not allow in sheet names to RemovePieces before the name
        /// reaches CreateSheet.
        /// </summary>
        private static string ToSafeSheetName(string originalName)
        {
            char[] invalidChar = new[] { '*', ':', '/', '?', ']', '[', '\\' };

            return originalName.RemovePieces(invalidChar);
        }

        /// <summary>
        ///  Add a row after the last row of the sheet, starting at column 'collbegin'.
        /// </summary>
        /// <param name="celulas"></param>
        /// <param name="fontSize"></param>
        /// <param name="collbegin"></param>
        public void AddRow(Cell[] celulas, int fontSize, int collbegin)
        {
            // Appends below the last existing row, so with rows 0..4 present the new row is 5. The
            // PhysicalNumberOfRows check sends an empty sheet to row 0.
            int rowIndex = sheet.PhysicalNumberOfRows > 0 ? sheet.LastRowNum + 1 : 0;
            IRow row = sheet.CreateRow(rowIndex);
            // i is the current column; each cell moves it forward by its CollSpan, so a merged
            // cell is not overwritten by the next one.
            int i = collbegin;
            foreach (var cel in celulas)
            {
                ICell cell = row.CreateCell(i);

                cell.SetCellValue(cel.Value);
                // A FontSize of 0 on the Cell means the method's fontSize is used; the style comes
                // from the shared cache.
                cell.CellStyle = GetCellStyte(cel.FontSize == 0 ? fontSize : cel.FontSize, cel.ColorIndex, cel.CellAlign, cel.EuroCurrencyFormat, cel.ShowBorders, cel.DataFormat, cel.VerticalAlign, cel.Bold);
                if (cel.IsFormula)
                {
                    cell.SetCellType(CellType.Formula);
                    cell.SetCellFormula(cel.Value);
                }

                // Text that parses as a number replaces the string set above with a numeric value,
                // and int is tried first: "42" becomes 42, "3.5" becomes 3.5 when the current
                // culture uses '.' as its decimal separator, and "abc" stays text.
                int parseInt = 0;
                double parseDouble = 0;
                var isInt = int.TryParse(cel.Value, out parseInt);
                var isDouble = false;
                if (!isInt)
                {
                    isDouble = double.TryParse(cel.Value, out parseDouble);
                }

                if (isInt)
                {
                    cell.SetCellType(CellType.Numeric);
                    cell.SetCellValue(parseInt);
                }
                if (isDouble)
                {
                    cell.SetCellType(CellType.Numeric);
                    cell.SetCellValue(parseDouble);
                }

                if (cel.CollSpan > 1 || cel.RowSpan > 1)
                {
                    // Region bounds are inclusive. At row 5, column 2, with CollSpan 3 and RowSpan
                    // 0, this merges rows 5..5 and columns 2..4.
                    sheet.AddMergedRegion(new CellRangeAddress(rowIndex, rowIndex +(cel.RowSpan >1 ? cel.RowSpan -1 : 0), i, i +(cel.CollSpan >1 ? cel.CollSpan -1 : 0) ));
                }

                // With CollSpan 3 the next cell starts at column 5. A CollSpan of 0 leaves the
                // next cell on the same column.
                i = i + cel.CollSpan;
            }
        }

        /// <summary>
        /// Same steps as the appending overload, but the row is written at the rowIndex the caller
        /// gives.
        /// </summary>
        public void AddRow(Cell[] celulas, int fontSize, int collbegin, int rowIndex)
        {
            IRow row = sheet.CreateRow(rowIndex);
            int i = collbegin;
            foreach (var cel in celulas)
            {
                ICell cell = row.CreateCell(i);

                cell.SetCellValue(cel.Value);
                cell.CellStyle = GetCellStyte(cel.FontSize == 0 ? fontSize : cel.FontSize, cel.ColorIndex, cel.CellAlign, cel.EuroCurrencyFormat, cel.ShowBorders, cel.DataFormat, cel.VerticalAlign, cel.Bold);
                if (cel.IsFormula)
                {
                    cell.SetCellType(CellType.Formula);
                    cell.SetCellFormula(cel.Value);
                }

                int parseInt = 0;
                double parseDouble = 0;
                var isInt = int.TryParse(cel.Value, out parseInt);
                var isDouble = false;
                if (!isInt)
                {
                    isDouble = double.TryParse(cel.Value, out parseDouble);
                }

                if (isInt)
                {
                    cell.SetCellType(CellType.Numeric);
                    cell.SetCellValue(parseInt);
                }
                if (isDouble)
                {
                    cell.SetCellType(CellType.Numeric);
                    cell.SetCellValue(parseDouble);
                }

                if (cel.CollSpan > 1 || cel.RowSpan > 1)
                {
                    sheet.AddMergedRegion(new CellRangeAddress(rowIndex, rowIndex + (cel.RowSpan > 1 ? cel.RowSpan - 1 : 0), i, i + (cel.CollSpan > 1 ? cel.CollSpan - 1 : 0)));
                }

                i = i + cel.CollSpan;
            }
        }

        /// <summary>
        /// Computes every formula in the workbook and stores the results in the cells.
        /// </summary>
        public void EvaluateAllFormulaCells()
        {
            XSSFFormulaEvaluator.EvaluateAllFormulaCells(hssfworkbook);
        }

        /// <summary>
        /// Starts at row 1, where AddSheet starts at row 0, so this overload leaves row 0 empty.
        /// </summary>
        public void AddShet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin)
        {
            AddSheet(celulas, shetName, fontSize, collbegin, 1);
        }

        public void AddSheet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin)
        {
            AddSheet(celulas, shetName, fontSize, collbegin, 0);
        }

        public void AddSheet(List<Cell[]> celulas, string shetName, int fontSize, int collbegin, int startRowIndex)
        {
            // This local sheet hides the field, so later AddRow calls still go to the earlier
            // sheet.
            ISheet sheet = hssfworkbook.CreateSheet(ToSafeSheetName(shetName));
            int rowIndex = startRowIndex;
            foreach (var ce in celulas)
            {
                IRow row = sheet.CreateRow(rowIndex);
                int i = collbegin;
                foreach (var cel in ce)
                {
                    ICell cell = row.CreateCell(i);
                    cell.SetCellValue(cel.Value);
                    cell.CellStyle = GetCellStyte(cel.FontSize == 0 ? fontSize : cel.FontSize, cel.ColorIndex, cel.CellAlign, cel.EuroCurrencyFormat, cel.ShowBorders, cel.DataFormat, cel.VerticalAlign, cel.Bold);

                    if (cel.IsFormula)
                    {
                        cell.SetCellType(CellType.Formula);
                        cell.SetCellFormula(cel.Value);
                    }

                    int parseInt = 0;
                    double parseDouble = 0;
                    var isInt = int.TryParse(cel.Value, out parseInt);
                    var isDouble = false;
                    if (!isInt)
                    {
                        isDouble = double.TryParse(cel.Value, out parseDouble);
                    }

                    if (isInt)
                    {
                        cell.SetCellType(CellType.Numeric);
                        cell.SetCellValue(parseInt);
                    }
                    if (isDouble)
                    {
                        cell.SetCellType(CellType.Numeric);
                        cell.SetCellValue(parseDouble);
                    }

                    if (cel.CollSpan > 1 || cel.RowSpan > 1)
                    {
                        sheet.AddMergedRegion(new CellRangeAddress(rowIndex, rowIndex + (cel.RowSpan > 1 ? cel.RowSpan - 1 : 0), i, i + (cel.CollSpan > 1 ? cel.CollSpan - 1 : 0)));
                    }

                    i = i + cel.CollSpan;
                }
                // Each inner array is one row. RowSpan does not move rowIndex forward, so the next
                // arrays still write into rows that a vertical merge covers.
                rowIndex++;
            }
        }

        /// <summary>
        /// A table with a blank TableName gets the sheet name "Nova folha".
        /// </summary>
        public void AddShet(DataTable dt, short headerRowColorIndex, short alternateRowColorIndex)
        {
            AddShet(dt, headerRowColorIndex, alternateRowColorIndex, string.IsNullOrWhiteSpace(dt.TableName) ? "Nova folha" : dt.TableName);
        }

        public void AddShet(DataTable dt, short headerRowColorIndex, short alternateRowColorIndex, string sheetName, bool withAltColor = true)
        {
            ISheet sheet = hssfworkbook.CreateSheet(PretyXLS.ToSafeSheetName(sheetName));
            // Centers the printed page both ways and shows and prints gridlines.
            sheet.HorizontallyCenter = sheet.VerticallyCenter = sheet.DisplayGridlines = sheet.IsPrintGridlines = true;

            sheet.CreateRow(sheet.LastRowNum);

            //Write the column names.
            int cols = dt.Columns.Count;

            //Setup a row and cell styles with color based on the users choices.
            var headerRowStyle = hssfworkbook.CreateCellStyle();
            // These two styles are created fresh on every call and do not go through the
            // UsedStyles cache.
            headerRowStyle.FillForegroundColor = headerRowColorIndex;
            headerRowStyle.FillPattern = FillPattern.SolidForeground;
            var alternateRowStyle = hssfworkbook.CreateCellStyle();
            alternateRowStyle.FillForegroundColor = alternateRowColorIndex;
            alternateRowStyle.FillPattern = FillPattern.SolidForeground;

            //Write the header row.
            IRow firstRow = sheet.CreateRow(0);
            for (int i = 0; i < cols; i++)
            {
                ICell cell = firstRow.CreateCell(i);
                cell.SetCellValue(dt.Columns[i].ColumnName);
                cell.CellStyle = headerRowStyle;
            }

            // rowOnSheet counts data rows from 1, so with withAltColor the 2nd, 4th and later even
            // data rows get the alternate fill, and odd ones keep the default style.
            int rowOnSheet = 1;
            foreach (DataRow dataRow in dt.Rows)
            {
                // Rows follow the header at row 0, so the first data row is row 1.
                var row = sheet.CreateRow(sheet.LastRowNum + 1);
                var alternate = rowOnSheet % 2;
                for (int i = 0; i < cols; i++)
                {
                    var cell = row.CreateCell(i);
                    // Every value is written as text from ToString, so numbers and dates are not
                    // stored as numeric cells.
                    cell.SetCellValue(dataRow[i].ToString());

                    if (withAltColor && alternate == 0)
                    {
                        cell.CellStyle = alternateRowStyle;
                    }
                }
                rowOnSheet++;
            }

            //Resize the columns in the spreadsheet to 'AutoFit'
            for (int i = 0; i < cols; i++)
            {
                // Runs after all rows are written, because the width is measured from the content
                // present at that point.
                sheet.AutoSizeColumn(i);
            }
        }

        /// <summary>
        /// Returns a cached style whose eight attributes all match. Otherwise it builds a style
        /// with its own font, records it in UsedStyles and returns it. A null dataFormat and an
        /// empty one count as different keys.
        /// </summary>
        private ICellStyle GetCellStyte(int fontSize, short npoiIndex, HorizontalAlignment ha, bool euroCurrencyFormat, bool withBorders, string dataFormat, VerticalAlignment va, bool bold)
        {
            var alreadyUsed = UsedStyles.FirstOrDefault(s => s.FontSize == fontSize && s.ColorIndex == npoiIndex && s.HAlignment == ha && s.euroCurrencyFormat == euroCurrencyFormat
                                                             && s.dataFormat == dataFormat && s.withBorders == withBorders && s.VAlignment == va && s.Bold == bold);
            if (alreadyUsed == null)
            {
                var cellStyle = hssfworkbook.CreateCellStyle();
                // The Automatic index means the cell gets no fill at all.
                if (HSSFColor.Automatic.Index != npoiIndex)
                {
                    cellStyle.FillForegroundColor = npoiIndex;
                    cellStyle.FillPattern = FillPattern.SolidForeground;
                }

                if (withBorders)
                {
                    cellStyle.BorderBottom = BorderStyle.Thin;
                    cellStyle.BorderTop = BorderStyle.Thin;
                    cellStyle.BorderRight = BorderStyle.Thin;
                    cellStyle.BorderLeft = BorderStyle.Thin;
                }

                // The euro format takes precedence, so a dataFormat passed together with it is
                // ignored.
                if (euroCurrencyFormat) {
                    cellStyle.DataFormat = hssfworkbook.CreateDataFormat().GetFormat("#,##0.00\\ _€");
                }
                else if (!string.IsNullOrWhiteSpace(dataFormat))
                {
                    cellStyle.DataFormat = hssfworkbook.CreateDataFormat().GetFormat(dataFormat);
                }


                cellStyle.Alignment = ha;
                cellStyle.VerticalAlignment = va;

                // Each new style gets its own font, because the font size and bold setting are
                // part of the cache key.
                IFont font = hssfworkbook.CreateFont();
                font.FontHeightInPoints = (short)fontSize;
                font.IsBold = bold;
                cellStyle.SetFont(font);

                UsedStyles.Add(new MyCellStyles() { ColorIndex = npoiIndex, HAlignment = ha, FontSize = fontSize, Style = cellStyle, euroCurrencyFormat = euroCurrencyFormat, dataFormat = dataFormat, withBorders = withBorders, VAlignment = va, Bold = bold });
                return cellStyle;
            }

            return alreadyUsed.Style;
        }



        /// <summary>
        /// Writes the whole workbook to memory and returns the bytes of the .xlsx file.
        /// </summary>
        public byte[] AsByteArray()
        {
            using (MemoryStream stream = new MemoryStream())
            {
                hssfworkbook.Write(stream);
                return stream.ToArray();
            }
        }

        /// <summary>
        /// Redefines the RGB values of a set of named palette indexes.
        /// </summary>
        private void SetColorsPalete()
        {
            palette.SetColorAtIndex(HSSFColor.Pink.Index, (byte)255, (byte)153, (byte)153);
            palette.SetColorAtIndex(HSSFColor.Blue.Index, (byte)102, (byte)178, (byte)255);
            palette.SetColorAtIndex(HSSFColor.Violet.Index, (byte)204, (byte)153, (byte)255);
            palette.SetColorAtIndex(HSSFColor.Green.Index, (byte)153, (byte)255, (byte)153);

            palette.SetColorAtIndex(HSSFColor.White.Index, (byte)255, (byte)255, (byte)255);
            palette.SetColorAtIndex(HSSFColor.BlueGrey.Index, (byte)128, (byte)128, (byte)128);
            palette.SetColorAtIndex(HSSFColor.Yellow.Index, (byte)255, (byte)255, (byte)0);
            palette.SetColorAtIndex(HSSFColor.Red.Index, (byte)255, (byte)51, (byte)51);
            palette.SetColorAtIndex(HSSFColor.Orange.Index, (byte)204, (byte)102, (byte)0);
            palette.SetColorAtIndex(HSSFColor.SeaGreen.Index, (byte)204, (byte)255, (byte)204);
            palette.SetColorAtIndex(HSSFColor.Indigo.Index, (byte)153, (byte)76, (byte)00);
            palette.SetColorAtIndex(HSSFColor.LightGreen.Index, (byte)204, (byte)226, (byte)198);
            palette.SetColorAtIndex(HSSFColor.LightBlue.Index, (byte)235, (byte)240, (byte)243);
        }

        /// <summary>
        /// Sets the width on the field sheet; the width is in 1/256ths of a character.
        /// </summary>
        public void SetColumnSize(int col_index, int colWidth)
        {
            sheet.SetColumnWidth(col_index, colWidth);
        }

        public partial class Cell
        {
            /// <summary>
            /// Number of columns the cell merges across, and also how far the column cursor moves
            /// after the cell is written.
            /// </summary>
            public int CollSpan { get; set; }

            /// <summary>
            /// Set only through SetRowSpan. The default of 0, like 1, means no vertical merge.
            /// </summary>
            public int RowSpan { get; set; }
            public string Value { get; set; }
            public short ColorIndex { get; set; }
            public HorizontalAlignment CellAlign { get; set; }
            /// <summary>
            /// 0 means the font size passed to AddRow or AddSheet is used.
            /// </summary>
            public int FontSize { get; set; }
            public bool EuroCurrencyFormat { get; set; }
            public bool IsFormula { get; set; }
            public bool ShowBorders { get; set; }
            public string DataFormat { get; set; }

            /// <summary>
            /// Main constructor that the others chain to. It leaves FontSize at 0, RowSpan at 0 and
            /// ShowBorders false.
            /// </summary>
            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, bool isFormula, bool euroCurrencyFormat, string dataFormat)
            {
                IsFormula = isFormula;
                CollSpan = collSpan;
                Value = val;
                ColorIndex = colorIndex;
                CellAlign = cellAlign;
                EuroCurrencyFormat = euroCurrencyFormat;
                DataFormat = dataFormat;
            }

            public void SetRowSpan(int rSpan)
            {
                RowSpan = rSpan;
            }

            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, bool isFormula, bool euroCurrencyFormat)
                : this(val, collSpan, colorIndex, cellAlign, isFormula, euroCurrencyFormat, "")
            {
            }

            /// <summary>
            /// Variant for a plain text or number cell with its own font size; it is never a
            /// formula and never uses the euro format.
            /// </summary>
            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, int fontSize, string dataFormat)
                : this(val, collSpan, colorIndex, cellAlign, false, false, dataFormat)
            {
                FontSize = fontSize;
            }


            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, int fontSize)
                : this(val, collSpan, colorIndex, cellAlign, fontSize, "")
            {

            }


            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign)
                : this(val, collSpan, colorIndex, cellAlign, 0)
            {
            }



            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, string dataFormat)
                : this(val, collSpan, colorIndex, cellAlign, false, false, dataFormat)
            {
            }

        }

        /// <summary>
        /// One cache entry: the attributes that must all match, plus the ICellStyle built for them.
        /// </summary>
        private class MyCellStyles
        {
            public int FontSize { get; set; }
            public short ColorIndex { get; set; }
            public HorizontalAlignment HAlignment { get; set; }
            public ICellStyle Style { get; set; }
            public bool euroCurrencyFormat { get; set; }
            public string dataFormat { get; set; }
            public bool withBorders { get; set; }
            public VerticalAlignment VAlignment { get; set; }
            public bool Bold { get; set; }
        }

    }
}
