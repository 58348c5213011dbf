/*
 * Helpers that open workbooks with NPOI and refill an .xlsx template. FillExcel keeps row 0 of the
 * first sheet, removes the rows below it, writes the given values from row 1 and returns the file
 * bytes.
 */
namespace ManageExcel
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using NPOI.SS.UserModel;
    using NPOI.XSSF.UserModel;

    using NPOI.HSSF.Util;
    public static class Utils
    {
        public static byte[] FillExcel(List<List<object>> info,Stream file)
        {
            PretyXLS2007 safeExcel = new PretyXLS2007(new XSSFWorkbook(file));
            // Starts at 1 so that row 0 of the template is kept.
            for (var j = 1; j <= safeExcel.sheet.LastRowNum; j++)
            {
                var r = safeExcel.sheet.GetRow(j);
                if (r != null)
                {
                    safeExcel.sheet.RemoveRow(r);
                }
            }

            int j1 = 1;
            foreach (var l in info)
            {
                List<PretyXLS2007.Cell> columns = new List<PretyXLS2007.Cell>();
                foreach (var j in l)
                {
                    // Each value becomes a centered, unfilled, one-column text or number cell. Its
                    // FontSize of 0 makes AddRow use 10.
                    columns.Add(new PretyXLS2007.Cell(j.ToString(), 1, HSSFColor.Automatic.Index, HorizontalAlignment.Center));
                }
                safeExcel.AddRow(columns.ToArray(), 10, 0, j1);
                j1 = j1 + 1;
            }
            return safeExcel.AsByteArray();
        }
        public static IWorkbook LoadExcel(string excelPath)
        {
            if (!File.Exists(excelPath))
                throw new FileNotFoundException();
            using (var file = File.OpenRead(excelPath))
                return WorkbookFactory.Create(file);
        }

        public static IWorkbook LoadExcel(Stream stream)
        {
            // A null or empty stream gives null, and the using block disposes the caller's stream.
            if (stream == null || stream.Length <= 0)
                return null;

            using (stream)
                return WorkbookFactory.Create(stream);
        }
    }
}
