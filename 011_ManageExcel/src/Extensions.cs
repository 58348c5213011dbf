/*
 * Reads Excel sheets through NPOI into flat cell lists or into ADO.NET tables. The GetCells
 * overloads all delegate to the four-index version, which walks rows and clamps each row's column
 * range to the cells that row actually has. ToDataTable takes one row as the header and turns each
 * later row into a DataRow. Header text becomes column names, and repeats are made unique with a
 * numeric suffix. The two export methods load a workbook and convert sheets with row 0 as the
 * header.
 */
namespace ManageExcel
{
	using MilaLia.Core.Extensions;
	using NPOI.HSSF.UserModel;
	using NPOI.HSSF.Util;
	using NPOI.HPSF;
	using NPOI.SS.UserModel;
	using NPOI.SS.Util;
	using NPOI.XSSF.UserModel;
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Data;
	using System.Linq;
	using System.Runtime.CompilerServices;

    public static partial class Extensions
    {
        public static List<ICell> GetCells(this ISheet sheet, int rowStartIndex, int colStartIndex)
        {
            // A null end column lets each row run to its own last cell, so rows of different
            // widths are all read in full.
            return sheet.GetCells(rowStartIndex, sheet.LastRowNum, colStartIndex, null);
        }

        public static List<ICell> GetCellsFromColumn(this ISheet sheet, int colIndex, int rowStartIndex)
        {
            // Start and end column are both colIndex, so this returns at most one cell per row,
            // from rowStartIndex down to the last row.
            return sheet.GetCells(rowStartIndex, sheet.LastRowNum, colIndex, new int?(colIndex));
        }

        public static List<ICell> GetCellsFromRow(this ISheet sheet, int rowIndex, int colStartIndex)
        {
            // Start and end row are the same, so only that row is read, from colStartIndex to its
            // last cell.
            return sheet.GetCells(rowIndex, rowIndex, colStartIndex, null);
        }

        public static List<ICell> GetCells(this ISheet sheet, int rowStartIndex, int rowEndIndex, int colStartIndex, int? colEndIndex)
        {
            List<ICell> list = new List<ICell>();
            // An inverted row or column range returns an empty list rather than throwing.
            if ((rowEndIndex < rowStartIndex) || ((colEndIndex.HasValue && (colEndIndex.Value < colStartIndex))))
            {
                return list;
            }
            // The row end is clamped to the sheet's last row, so callers can pass a large value to
            // mean "to the end".
            if (rowEndIndex > sheet.LastRowNum)
            {
                rowEndIndex = sheet.LastRowNum;
            }
            for (int i = rowStartIndex; i <= rowEndIndex; i++)
            {
                IRow row = sheet.GetRow(i);
                // Rows never created in the sheet come back null and are skipped, so gaps produce
                // no entries.
                if (row != null)
                {
                    // Each row narrows the end column to its own LastCellNum, without changing
                    // the end column used for later rows.
                    // LastCellNum is one past the last cell, so the inclusive loop also asks for
                    // one index beyond the row's end, and GetCell simply returns null there.
                    int rowColEndIndex = colEndIndex ?? row.LastCellNum;
                    // An explicit end column beyond the row's cells is cut back. For example, with
                    // colEndIndex 10 and a row whose LastCellNum is 4, columns colStartIndex to 4
                    // are asked for.
                    if (!colEndIndex.HasValue || (colEndIndex.Value > row.LastCellNum))
                    {
                        rowColEndIndex = row.LastCellNum;
                    }
                    for (int j = colStartIndex; j <= rowColEndIndex; j++)
                    {
                        ICell cell = row.GetCell(j);
                        // Cells never created in a row are left out, so list positions do not map
                        // to column indexes.
                        if (cell != null)
                        {
                            list.Add(cell);
                        }
                    }
                }
            }
            return list;
        }

        public static DataTable ToDataTable(this ISheet sheet, int headerRowIndex)
        {
            DataTable table = new DataTable(sheet.SheetName);
            int physicalNumberOfRows = sheet.PhysicalNumberOfRows;
            IEnumerator rowEnumerator = sheet.GetRowEnumerator();
            while (rowEnumerator.MoveNext())
            {
                IRow current = (IRow) rowEnumerator.Current;
                // Rows above the header are ignored, and the enumerator yields only rows that
                // exist in the sheet.
                if (current.RowNum >= headerRowIndex)
                {
                    if (current.RowNum == headerRowIndex)
                    {
                        // Column names come from the header row's existing cells, read as strings.
                        IEnumerable<DataColumn> dataColumns = GetDataColumns(current.Cells);
                        // The sequence is enumerated twice, by Any and by ToArray, and each pass
                        // builds new DataColumn objects, so the columns added come from the
                        // ToArray pass.
                        if (dataColumns.Any<DataColumn>())
                        {
                            table.Columns.AddRange(dataColumns.ToArray<DataColumn>());
                        }
                    }
                    else
                    {
                        DataRow row = table.NewRow();
                        // Each data cell goes into the DataRow column with the same index as its
                        // sheet column.
                        for (int i = 0; i < current.LastCellNum; i++)
                        {
                            ICell cell = current.GetCell(i);
                            if (cell == null)
                            {
                                row[i] = null;
                            }
                            else
                            {
                                // Each listed case uses continue to move to the next cell. Only
                                // types not listed, such as formulas, fall through to the line
                                // after the switch.
                                switch (cell.CellType)
                                {
                                    case CellType.Blank:
                                        // A blank cell gets the literal text "[null]", which tells
                                        // it apart from a cell that does not exist at all.
                                        row[i] = "[null]";
                                        continue;

                                    case CellType.Boolean:
                                        row[i] = cell.BooleanCellValue;
                                        continue;

                                    case CellType.Numeric:
                                        // Numbers are stored as the text of NPOI's cell ToString
                                        // rather than as a double.
                                        row[i] = cell.ToString();
                                        continue;

                                    case CellType.String:
                                        row[i] = cell.StringCellValue;
                                        continue;

                                    case CellType.Error:
                                        row[i] = cell.ErrorCellValue;
                                        continue;
                                }
                                // Formula cells store the formula text with a leading "=", not a
                                // computed result.
                                row[i] = "=" + cell.CellFormula;
                            }
                        }
                        table.Rows.Add(row);
                    }
                }
            }
            return table;
        }

        private static IEnumerable<DataColumn> GetDataColumns(List<ICell> cells)
        {
            return GatherColumnNames(cells).Select<string, DataColumn>(x => new DataColumn(x));
        }

        private static IEnumerable<string> GatherColumnNames(List<ICell> cells)
        {
            List<string> list = new List<string>();
            foreach (ICell cell in cells)
            {
                // Names are trimmed before the duplicate check, so "Name" and " Name " collide.
                list.Add(GetUniqueColumnName(list, cell.StringCellValue.Trim()));
            }
            return list;
        }

        private static string GetUniqueColumnName(IEnumerable<string> columnNames, string columnName)
        {
            string str = columnName;
            int num = 1;
            // The counter is always added to the base name, not to the previous attempt. For
            // "Name", "Name", "Name" the loop yields "Name", "Name1", "Name2". For "Name",
            // "Name1", "Name" the third is tested as "Name" and "Name1" before it becomes "Name2".
            while (columnNames.Contains<string>(str))
            {
                str = columnName + num.ToString();
                num++;
            }
            return str;
        }

        public static DataSet ExportToDataSet(string excelPath)
        {
            IWorkbook workbook = Utils.LoadExcel(excelPath);
            DataSet set = new DataSet();
            for (int i = 0; i < workbook.NumberOfSheets; i++)
            {
                ISheet sheet = workbook.GetSheetAt(i);
                // Each sheet becomes a table named after the sheet, with row 0 as the header.
                set.Tables.Add(sheet.ToDataTable(0));
            }
            return set;
        }

        public static DataTable ExportFirstSheetToDataTable(string excelPath)
        {
            IWorkbook workbook = Utils.LoadExcel(excelPath);
            // Only the sheet at index 0 is converted, with row 0 as its header.
            return workbook.GetSheetAt(0).ToDataTable(0);
        }
    }
}
