using System;
using System.IO;
using NPOI.SS.UserModel;

namespace ManageExcel
{
    // What 004 calls on PretyXLS2007 besides the members of PretyXLS2007.cs (it names the class PrettyXLSX).
    public partial class PretyXLS2007 : IDisposable
    {
        /// <summary>
        /// Appends the row (rowIndex null) or writes it at rowIndex, from startColumnIndex.
        /// </summary>
        public void AddRow(Cell[] celulas, int fontSize = 11, int startColumnIndex = 0, int? rowIndex = null)
        {
            if (rowIndex.HasValue)
                AddRow(celulas, fontSize, startColumnIndex, rowIndex.Value);
            else
                AddRow(celulas, fontSize, startColumnIndex);
            // A cell with a Width sets the width of its first column, in characters.
            var i = startColumnIndex;
            foreach (var cel in celulas)
            {
                if (cel.Width > 0) sheet.SetColumnWidth(i, cel.Width * 256);
                i += cel.CollSpan;
            }
        }

        /// <summary>
        /// A new sheet from one Cell array per row, from row 0 and column 0.
        /// </summary>
        public void AddSheet(System.Collections.Generic.List<Cell[]> celulas, string shetName, int fontSize)
        {
            AddSheet(celulas, shetName, fontSize, 0, 0);
        }

        /// <summary>
        /// Fits every used column of every sheet to its contents.
        /// </summary>
        public void AutoSizeColumns()
        {
            for (var s = 0; s < hssfworkbook.NumberOfSheets; s++)
            {
                var sh = hssfworkbook.GetSheetAt(s);
                var columns = 0;
                for (var r = sh.FirstRowNum; r <= sh.LastRowNum; r++)
                    columns = Math.Max(columns, sh.GetRow(r)?.LastCellNum ?? 0);
                for (var c = 0; c < columns; c++) sh.AutoSizeColumn(c);
            }
        }

        /// <summary>
        /// Makes the first sheet the one shown when the file is opened.
        /// </summary>
        public void SelectFirstSheet()
        {
            hssfworkbook.SetActiveSheet(0);
        }

        /// <summary>
        /// The workbook in the xlsx format, positioned at its start.
        /// </summary>
        public Stream AsStream()
        {
            return new MemoryStream(AsByteArray());
        }

        /// <summary>
        /// The workbook is built in memory and holds nothing to release.
        /// </summary>
        public void Dispose()
        {
        }

        public partial class Cell
        {
            public bool Bold { get; set; }
            public VerticalAlignment VerticalAlign { get; set; } = VerticalAlignment.Bottom;
            /// <summary>Width of the cell's column in characters; 0 leaves it as it is.</summary>
            public int Width { get; set; }

            public Cell(string val, int collSpan, short colorIndex, HorizontalAlignment cellAlign, VerticalAlignment verticalAlign, int fontSize, bool showBorders)
                : this(val, collSpan, colorIndex, cellAlign, fontSize)
            {
                VerticalAlign = verticalAlign;
                ShowBorders = showBorders;
            }

            /// <summary>
            /// colorIndex 64 is no fill.
            /// </summary>
            public Cell(string val, int collSpan = 1, short colorIndex = 64, HorizontalAlignment hAlign = HorizontalAlignment.General, short width = 0)
                : this(val, collSpan, colorIndex, hAlign)
            {
                Width = width;
            }
        }
    }
}
