using System.Collections;
using Telerik.Reporting;
using Telerik.Reporting.Processing;

namespace MilaLia.Reporting
{
    /// <summary>The maker's helpers for Telerik reports: books of reports and their exports.</summary>
    public static class Reports
    {
        /// <summary>Adds the report to the book, after the reports it already holds.</summary>
        public static void AddPage(this ReportBook book, Report report)
        {
            book.Reports.Add(report);
        }

        /// <summary>A book holding the report alone.</summary>
        public static ReportBook AsBook(this Report report)
        {
            var book = new ReportBook();
            book.AddPage(report);
            return book;
        }

        /// <summary>The document (a report or a book) rendered as PDF.</summary>
        public static byte[] ToPDF(this IReportDocument document)
        {
            return Render("PDF", document, null);
        }

        /// <summary>The document rendered as a Word 2007 (.docx) file.</summary>
        public static byte[] ToWord2007(this IReportDocument document)
        {
            return Render("DOCX", document, null);
        }

        /// <summary>The document rendered as an Excel 97-2003 (.xls) workbook, a new worksheet at each page break when asked.</summary>
        public static byte[] ToExcel97(this IReportDocument document, bool splitWorksheetOnPageBreak)
        {
            return Render("XLS", document, new Hashtable { ["SplitWorksheetOnPageBreak"] = splitWorksheetOnPageBreak });
        }

        private static byte[] Render(string format, IReportDocument document, Hashtable deviceInfo)
        {
            var source = new InstanceReportSource { ReportDocument = document };
            return new ReportProcessor().RenderReport(format, source, deviceInfo).DocumentBytes;
        }
    }
}
