// Stand-in for SpreadsheetLight's SLDocument: worksheets of cell values and styles, merged ranges, tables and column
// widths, kept in memory and written as an .xlsx workbook (Open XML SDK) by SaveAs.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    public class SLDocument : IDisposable
    {
        public const string DefaultFirstSheetName = "Sheet1";

        private class Sheet
        {
            public string Name;
            public readonly SortedDictionary<(int Row, int Col), (object Value, SLStyle Style)> Cells = new SortedDictionary<(int, int), (object, SLStyle)>();
            public readonly List<SLCellPointRange> Merged = new List<SLCellPointRange>();
            public readonly List<SLTable> Tables = new List<SLTable>();
            public readonly SortedDictionary<int, double> Widths = new SortedDictionary<int, double>();
        }

        private readonly List<Sheet> sheets = new List<Sheet> { new Sheet { Name = DefaultFirstSheetName } };
        private Sheet current;

        public SLDocument()
        {
            current = sheets[0];
        }

        private Sheet Find(string name) => sheets.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>False when no sheet has the old name or another has the new one.</summary>
        public bool RenameWorksheet(string worksheetName, string newWorksheetName)
        {
            var sheet = Find(worksheetName);
            if (sheet == null || (Find(newWorksheetName) != null && Find(newWorksheetName) != sheet)) return false;
            sheet.Name = newWorksheetName;
            return true;
        }

        /// <summary>Adds a worksheet and selects it; false when the name is taken.</summary>
        public bool AddWorksheet(string worksheetName)
        {
            if (Find(worksheetName) != null) return false;
            sheets.Add(current = new Sheet { Name = worksheetName });
            return true;
        }

        private void Set(int rowIndex, int columnIndex, object value)
        {
            current.Cells.TryGetValue((rowIndex, columnIndex), out var cell);
            current.Cells[(rowIndex, columnIndex)] = (value, cell.Style);
        }

        public bool SetCellValue(int rowIndex, int columnIndex, string data)
        {
            // Text starting with "=" stays plain text here, whereas SpreadsheetLight's string
            // overload stores it as a formula.
            Set(rowIndex, columnIndex, data);
            return true;
        }

        /// <summary>A copy of the cell's style, to change and set again.</summary>
        public SLStyle GetCellStyle(int rowIndex, int columnIndex) =>
            current.Cells.TryGetValue((rowIndex, columnIndex), out var cell) && cell.Style != null ? cell.Style.Clone() : new SLStyle();

        public bool SetCellStyle(int rowIndex, int columnIndex, SLStyle style)
        {
            current.Cells.TryGetValue((rowIndex, columnIndex), out var cell);
            current.Cells[(rowIndex, columnIndex)] = (cell.Value, style.Clone());
            return true;
        }

        /// <summary>Merges the range (more than one cell, overlapping no merged range); false otherwise.</summary>
        public bool MergeWorksheetCells(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex)
        {
            if (startRowIndex == endRowIndex && startColumnIndex == endColumnIndex) return false;
            if (current.Merged.Any(m => m.StartRowIndex <= endRowIndex && startRowIndex <= m.EndRowIndex
                                        && m.StartColumnIndex <= endColumnIndex && startColumnIndex <= m.EndColumnIndex)) return false;
            current.Merged.Add(new SLCellPointRange(startRowIndex, startColumnIndex, endRowIndex, endColumnIndex));
            return true;
        }

        /// <summary>Merges the range and gives each of its cells the style.</summary>
        public bool MergeWorksheetCells(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex, SLStyle style)
        {
            if (!MergeWorksheetCells(startRowIndex, startColumnIndex, endRowIndex, endColumnIndex)) return false;
            for (var r = startRowIndex; r <= endRowIndex; r++)
                for (var c = startColumnIndex; c <= endColumnIndex; c++)
                    SetCellStyle(r, c, style);
            return true;
        }

        /// <summary>Writes the table's rows from the cell given (the column names first, with includeHeader):
        /// numbers, dates (short date format) and Booleans keep their type, the rest is text.</summary>
        public bool ImportDataTable(int startRowIndex, int startColumnIndex, DataTable data, bool includeHeader)
        {
            var row = startRowIndex;
            if (includeHeader)
            {
                for (var c = 0; c < data.Columns.Count; c++) Set(row, startColumnIndex + c, data.Columns[c].ColumnName);
                row++;
            }
            foreach (DataRow dr in data.Rows)
            {
                for (var c = 0; c < data.Columns.Count; c++)
                {
                    var value = dr[c];
                    if (value is DBNull) continue;
                    Set(row, startColumnIndex + c, value is DateTime || value is bool || IsNumber(value) ? value : value.ToString());
                    if (value is DateTime)
                    {
                        var style = GetCellStyle(row, startColumnIndex + c);
                        style.NumberFormatId = 14;
                        SetCellStyle(row, startColumnIndex + c, style);
                    }
                }
                row++;
            }
            return true;
        }

        private static bool IsNumber(object value) =>
            value is byte || value is short || value is int || value is long || value is float || value is double || value is decimal;

        /// <summary>A table over the range, whose first row holds the column names; InsertTable adds it.</summary>
        public SLTable CreateTable(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex) =>
            new SLTable(startRowIndex, startColumnIndex, endRowIndex, endColumnIndex);

        /// <summary>False when the table overlaps one already inserted.</summary>
        public bool InsertTable(SLTable table)
        {
            var r = table.Range;
            if (current.Tables.Any(t => t.Range.StartRowIndex <= r.EndRowIndex && r.StartRowIndex <= t.Range.EndRowIndex
                                        && t.Range.StartColumnIndex <= r.EndColumnIndex && r.StartColumnIndex <= t.Range.EndColumnIndex)) return false;
            current.Tables.Add(table);
            return true;
        }

        /// <summary>Widens each column to its longest text (about one unit a character).</summary>
        public void AutoFitColumn(int startColumnIndex, int endColumnIndex)
        {
            for (var c = startColumnIndex; c <= endColumnIndex; c++)
            {
                // Width is guessed from the character count of each value, whereas
                // SpreadsheetLight measures the rendered text in the cell's font, so columns can
                // come out narrower or wider than theirs.
                var longest = current.Cells.Where(x => x.Key.Col == c).Select(x => ToText(x.Value.Value).Length).DefaultIfEmpty(0).Max();
                if (longest > 0) current.Widths[c] = Math.Min(255, longest + 2);
            }
        }

        private static string ToText(object value) =>
            value is DateTime d ? d.ToShortDateString() : Convert.ToString(value, CultureInfo.InvariantCulture) ?? "";

        public void SaveAs(Stream stream)
        {
            using (var doc = SpreadsheetDocument.Create(stream, SpreadsheetDocumentType.Workbook))
            {
                var workbookPart = doc.AddWorkbookPart();
                var styles = new List<string> { new SLStyle().Key };
                var styleOf = new Dictionary<string, SLStyle> { [styles[0]] = new SLStyle() };
                var tableId = 0u;
                var sheetList = new Sheets();
                for (var i = 0; i < sheets.Count; i++)
                {
                    var sheetPart = workbookPart.AddNewPart<WorksheetPart>();
                    var worksheet = new Worksheet();
                    if (sheets[i].Widths.Count > 0)
                        worksheet.Append(new Columns(sheets[i].Widths.Select(w => new Column { Min = (uint)w.Key, Max = (uint)w.Key, Width = w.Value, CustomWidth = true })));
                    var sheetData = new SheetData();
                    foreach (var rowCells in sheets[i].Cells.GroupBy(x => x.Key.Row))
                    {
                        var row = new Row { RowIndex = (uint)rowCells.Key };
                        foreach (var cell in rowCells)
                        {
                            var style = cell.Value.Style ?? new SLStyle();
                            var index = styles.IndexOf(style.Key);
                            if (index < 0)
                            {
                                styles.Add(style.Key);
                                styleOf[style.Key] = style;
                                index = styles.Count - 1;
                            }
                            var c = ToCell(cell.Value.Value);
                            c.CellReference = Reference(cell.Key.Row, cell.Key.Col);
                            if (index > 0) c.StyleIndex = (uint)index;
                            row.Append(c);
                        }
                        sheetData.Append(row);
                    }
                    worksheet.Append(sheetData);
                    if (sheets[i].Merged.Count > 0)
                        worksheet.Append(new MergeCells(sheets[i].Merged.Select(m => new MergeCell { Reference = Reference(m) })));
                    if (sheets[i].Tables.Count > 0)
                    {
                        var tableParts = new TableParts { Count = (uint)sheets[i].Tables.Count };
                        foreach (var t in sheets[i].Tables)
                        {
                            var tablePart = sheetPart.AddNewPart<TableDefinitionPart>();
                            tablePart.Table = ToTable(sheets[i], t, ++tableId);
                            tableParts.Append(new TablePart { Id = sheetPart.GetIdOfPart(tablePart) });
                        }
                        worksheet.Append(tableParts);
                    }
                    sheetPart.Worksheet = worksheet;
                    sheetList.Append(new DocumentFormat.OpenXml.Spreadsheet.Sheet { Id = workbookPart.GetIdOfPart(sheetPart), SheetId = (uint)(i + 1), Name = sheets[i].Name });
                }
                workbookPart.Workbook = new Workbook(new WorkbookProperties(), sheetList);
                workbookPart.AddNewPart<WorkbookStylesPart>().Stylesheet = ToStylesheet(styles.Select(k => styleOf[k]).ToList());
            }
        }

        private static Cell ToCell(object value)
        {
            switch (value)
            {
                case null: return new Cell();
                case bool b: return new Cell { DataType = CellValues.Boolean, CellValue = new CellValue(b ? "1" : "0") };
                case DateTime d: return new Cell { CellValue = new CellValue(d.ToOADate().ToString(CultureInfo.InvariantCulture)) };
                // Strings are written inline in each cell here, whereas SpreadsheetLight puts them
                // in the workbook's shared string table; both open in Excel, but the part layout
                // differs.
                case string s: return new Cell { DataType = CellValues.InlineString, InlineString = new InlineString(new Text(s) { Space = SpaceProcessingModeValues.Preserve }) };
                default: return new Cell { CellValue = new CellValue(Convert.ToString(value, CultureInfo.InvariantCulture)) };
            }
        }

        private static Table ToTable(Sheet sheet, SLTable t, uint id)
        {
            var r = t.Range;
            var names = new List<string>();
            for (var c = r.StartColumnIndex; c <= r.EndColumnIndex; c++)
            {
                // Column names come from the header row; Excel needs them unique and not empty.
                sheet.Cells.TryGetValue((r.StartRowIndex, c), out var header);
                var name = ToText(header.Value);
                if (name.Length == 0) name = "Column" + (c - r.StartColumnIndex + 1);
                var unique = name;
                for (var n = 2; names.Contains(unique, StringComparer.OrdinalIgnoreCase); n++) unique = name + n;
                names.Add(unique);
                sheet.Cells[(r.StartRowIndex, c)] = (unique, header.Style);
            }
            return new Table(
                new AutoFilter { Reference = Reference(r) },
                new TableColumns(names.Select((n, i) => new TableColumn { Id = (uint)(i + 1), Name = n })) { Count = (uint)names.Count },
                new TableStyleInfo { Name = t.StyleName, ShowRowStripes = t.HasBandedRows, ShowColumnStripes = t.HasBandedColumns, ShowFirstColumn = false, ShowLastColumn = false })
            {
                Id = id,
                Name = "Table" + id,
                DisplayName = "Table" + id,
                Reference = Reference(r),
                TotalsRowShown = false,
            };
        }

        private static Stylesheet ToStylesheet(List<SLStyle> styles)
        {
            // Only font colour, fill colour, number format and horizontal alignment reach the file
            // here, whereas SpreadsheetLight also writes font name, size and weight, borders and
            // the other style settings it keeps.
            var fonts = new List<string> { null };
            var fills = new List<string> { null, null };
            var formats = new CellFormats();
            foreach (var s in styles)
            {
                if (!fonts.Contains(s.FontColor)) fonts.Add(s.FontColor);
                if (s.FillColor != null && !fills.Skip(2).Contains(s.FillColor)) fills.Add(s.FillColor);
                var format = new CellFormat
                {
                    FontId = (uint)fonts.IndexOf(s.FontColor),
                    FillId = s.FillColor == null ? 0u : (uint)(fills.Skip(2).ToList().IndexOf(s.FillColor) + 2),
                    BorderId = 0,
                    FormatId = 0,
                    NumberFormatId = s.NumberFormatId,
                };
                if (s.FontColor != null) format.ApplyFont = true;
                if (s.FillColor != null) format.ApplyFill = true;
                if (s.NumberFormatId != 0) format.ApplyNumberFormat = true;
                if (s.Alignment?.Horizontal != null)
                {
                    format.ApplyAlignment = true;
                    format.Alignment = new Alignment { Horizontal = s.Alignment.Horizontal.Value };
                }
                formats.Append(format);
            }
            formats.Count = (uint)styles.Count;
            return new Stylesheet(
                new Fonts(fonts.Select(color =>
                {
                    // Every font is Calibri 11 whatever the style holds, so only the colour tells
                    // one font from another.
                    var font = new Font(new FontSize { Val = 11 }, new FontName { Val = "Calibri" });
                    if (color != null) font.InsertAt(new Color { Rgb = color }, 1);
                    return font;
                })) { Count = (uint)fonts.Count },
                new Fills(new[] { new Fill(new PatternFill { PatternType = PatternValues.None }), new Fill(new PatternFill { PatternType = PatternValues.Gray125 }) }
                    .Concat(fills.Skip(2).Select(color => new Fill(new PatternFill(new ForegroundColor { Rgb = color }) { PatternType = PatternValues.Solid })))) { Count = (uint)fills.Count },
                new Borders(new Border(new LeftBorder(), new RightBorder(), new TopBorder(), new BottomBorder(), new DiagonalBorder())) { Count = 1 },
                new CellStyleFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0 }) { Count = 1 },
                formats,
                new CellStyles(new CellStyle { Name = "Normal", FormatId = 0, BuiltinId = 0 }) { Count = 1 });
        }

        private static string Reference(SLCellPointRange r) =>
            Reference(r.StartRowIndex, r.StartColumnIndex) + ":" + Reference(r.EndRowIndex, r.EndColumnIndex);

        /// <summary>A1-style reference: column 1 is A, 27 is AA.</summary>
        private static string Reference(int rowIndex, int columnIndex)
        {
            var letters = "";
            for (var c = columnIndex; c > 0; c = (c - 1) / 26) letters = (char)('A' + (c - 1) % 26) + letters;
            return letters + rowIndex;
        }

        /// <summary>
        /// Nothing is released here because every sheet lives in plain collections, whereas
        /// SpreadsheetLight's Dispose closes the in-memory package it works on.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
