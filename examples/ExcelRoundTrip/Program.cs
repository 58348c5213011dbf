// Builds an .xls (PretyXLS) and an .xlsx (PretyXLS2007) from the rows of a CSV file, writes both,
// reads each back with ManageExcel.Extensions (its first line as the header row) and prints the rows.
// Usage: ExcelRoundTrip.exe rows.csv [output folder]
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using ManageExcel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;

namespace ExcelRoundTrip
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: ExcelRoundTrip <file.csv> [output folder]");
                return 2;
            }
            // Blank or whitespace-only lines are dropped. Each line is split on every comma with
            // no quoting, so a field holding a comma becomes two cells, and rows may differ in
            // length.
            var lines = File.ReadAllLines(args[0]).Where(l => l.Trim().Length > 0).Select(l => l.Split(',')).ToList();
            var outDir = args.Length > 1 ? args[1] : ".";
            Directory.CreateDirectory(outDir);
            var name = Path.GetFileNameWithoutExtension(args[0]);

            var xls = new PretyXLS();
            // Each CSV value becomes one cell with span 1, automatic colour and left alignment, in
            // font size 10.
            xls.AddSheet(lines.Select(l => l.Select(v => new PretyXLS.Cell(v, 1, HSSFColor.Automatic.Index, HorizontalAlignment.Left)).ToArray()).ToList(), name, 10, 0);
            var xlsPath = Path.Combine(outDir, name + ".xls");
            File.WriteAllBytes(xlsPath, xls.AsByteArray());

            var xlsx = new PretyXLS2007();
            // The same cells go into the xlsx builder, so the two files differ only in format.
            xlsx.AddSheet(lines.Select(l => l.Select(v => new PretyXLS2007.Cell(v, 1, HSSFColor.Automatic.Index, HorizontalAlignment.Left)).ToArray()).ToList(), name, 10, 0);
            var xlsxPath = Path.Combine(outDir, name + ".xlsx");
            File.WriteAllBytes(xlsxPath, xlsx.AsByteArray());

            // The .xls is read through ExportToDataSet and its first table; the .xlsx through
            // ExportFirstSheetToDataTable.
            Print(xlsPath, Extensions.ExportToDataSet(xlsPath).Tables[0]);
            Print(xlsxPath, Extensions.ExportFirstSheetToDataTable(xlsxPath));
            return 0;
        }

        /// <summary>
        /// Prints the header line from the column names, then one comma-joined line per row.
        /// string.Join writes a null cell as empty text, so an empty cell shows as nothing between
        /// two commas.
        /// </summary>
        private static void Print(string path, DataTable table)
        {
            Console.WriteLine("{0} (sheet {1}):", path, table.TableName);
            Console.WriteLine(string.Join(",", table.Columns.Cast<DataColumn>().Select(c => c.ColumnName)));
            foreach (DataRow row in table.Rows)
                Console.WriteLine(string.Join(",", row.ItemArray));
        }
    }
}
