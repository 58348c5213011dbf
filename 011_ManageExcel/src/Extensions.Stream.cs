using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using NPOI.SS.UserModel;

namespace ManageExcel
{
    // What 004 calls to read a workbook from a stream (xls or xlsx); the caller keeps the stream.
    public static partial class Extensions
    {
        /// <summary>
        /// The first sheet as a table: with firstRowHasHeaders its first row names the columns,
        /// else the columns are Column1, Column2, ... and every row is data (a missing row is empty).
        /// </summary>
        public static DataTable ExportFirstSheetToDataTable(this Stream stream, bool firstRowHasHeaders)
        {
            return ToDataTable(WorkbookFactory.Create(stream).GetSheetAt(0), firstRowHasHeaders);
        }

        /// <summary>
        /// One table per sheet, named after it, read as ExportFirstSheetToDataTable reads the first.
        /// </summary>
        public static List<DataTable> ExportToDataTables(this Stream stream, bool firstRowHasHeaders)
        {
            var workbook = WorkbookFactory.Create(stream);
            return Enumerable.Range(0, workbook.NumberOfSheets).Select(i => ToDataTable(workbook.GetSheetAt(i), firstRowHasHeaders)).ToList();
        }

        private static DataTable ToDataTable(ISheet sheet, bool firstRowHasHeaders)
        {
            if (firstRowHasHeaders)
                return sheet.ToDataTable(sheet.FirstRowNum);
            var table = new DataTable(sheet.SheetName);
            var rows = sheet.PhysicalNumberOfRows == 0 ? new List<IRow>() : Enumerable.Range(sheet.FirstRowNum, sheet.LastRowNum - sheet.FirstRowNum + 1).Select(sheet.GetRow).ToList();
            var columns = rows.Select(r => (int)(r?.LastCellNum ?? 0)).DefaultIfEmpty(0).Max();
            for (var c = 1; c <= columns; c++) table.Columns.Add("Column" + c);
            // Text as the sheet shows it; formulas by their result.
            var formatter = new DataFormatter();
            var evaluator = sheet.Workbook.GetCreationHelper().CreateFormulaEvaluator();
            foreach (var r in rows)
                table.Rows.Add(Enumerable.Range(0, columns).Select(c => r?.GetCell(c) == null ? null : (object)formatter.FormatCellValue(r.GetCell(c), evaluator)).ToArray());
            return table;
        }
    }
}
