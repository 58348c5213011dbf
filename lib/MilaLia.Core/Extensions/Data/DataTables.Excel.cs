/*
 * Writes a DataTable as an XML Spreadsheet 2003 workbook. ToExcelStream opens an XmlWriter over
 * the caller's stream and writes one date style, one worksheet, a header row of column names and
 * one row per data row. It passes each value to Cell, which picks the cell's Data type from the
 * value's runtime type. The stream stays open and stays the caller's to dispose.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace MilaLia.Core.Extensions.Data
{
    public static partial class DataTables
    {
        private const string SpreadsheetNs = "urn:schemas-microsoft-com:office:spreadsheet";

        /// <summary>
        /// Writes the table to the stream as an Excel workbook (the XML Spreadsheet 2003 format,
        /// which Excel opens as .xls): one sheet, the column names in the first row, numbers as
        /// numbers, dates as dates; the stream is left at the end of what was written.
        /// </summary>
        public static void ToExcelStream(this DataTable table, Stream stream)
        {
            // No byte order mark is written. CloseOutput false keeps the stream open when the
            // using block disposes the writer, which flushes it.
            var settings = new XmlWriterSettings { Encoding = new UTF8Encoding(false), CloseOutput = false, Indent = false };
            using (var xml = XmlWriter.Create(stream, settings))
            {
                xml.WriteStartDocument();
                xml.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                xml.WriteStartElement("Workbook", SpreadsheetNs);
                // Declaring the ss prefix makes every attribute written in SpreadsheetNs come out
                // as ss:ID, ss:Name and so on.
                xml.WriteAttributeString("xmlns", "ss", null, SpreadsheetNs);
                xml.WriteStartElement("Styles", SpreadsheetNs);
                xml.WriteStartElement("Style", SpreadsheetNs);
                // Cell refers to this style by the ID "date", so the two must match.
                xml.WriteAttributeString("ID", SpreadsheetNs, "date");
                xml.WriteStartElement("NumberFormat", SpreadsheetNs);
                xml.WriteAttributeString("Format", SpreadsheetNs, "dd/mm/yyyy");
                xml.WriteEndElement();
                xml.WriteEndElement();
                xml.WriteEndElement();
                xml.WriteStartElement("Worksheet", SpreadsheetNs);
                xml.WriteAttributeString("Name", SpreadsheetNs, string.IsNullOrEmpty(table.TableName) ? "Sheet1" : table.TableName);
                xml.WriteStartElement("Table", SpreadsheetNs);
                xml.WriteStartElement("Row", SpreadsheetNs);
                foreach (DataColumn column in table.Columns) Cell(xml, column.ColumnName);
                xml.WriteEndElement();
                foreach (DataRow row in table.Rows)
                {
                    xml.WriteStartElement("Row", SpreadsheetNs);
                    foreach (var value in row.ItemArray) Cell(xml, value);
                    xml.WriteEndElement();
                }
                // WriteEndDocument closes the Table, Worksheet and Workbook elements that are
                // still open.
                xml.WriteEndDocument();
            }
        }

        private static void Cell(XmlWriter xml, object value)
        {
            xml.WriteStartElement("Cell", SpreadsheetNs);
            // StyleID must come before the Data child, because attributes cannot follow child
            // content.
            if (value is DateTime)
                xml.WriteAttributeString("StyleID", SpreadsheetNs, "date");
            // A null or DBNull value gives an empty Cell, so the columns still line up.
            if (value != null && !(value is DBNull))
            {
                // Because && binds tighter than ||, a decimal counts as a Number on its own, and a
                // char falls through to String. For example, int 5 becomes Number "5", and a date
                // becomes an invariant ISO text shown as dd/mm/yyyy.
                string type, text;
                if (value is DateTime date) { type = "DateTime"; text = date.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture); }
                else if (value is bool b) { type = "Boolean"; text = b ? "1" : "0"; }
                else if (value is IConvertible && value.GetType().IsPrimitive && !(value is char) || value is decimal)
                { type = "Number"; text = Convert.ToString(value, CultureInfo.InvariantCulture); }
                else { type = "String"; text = Convert.ToString(value, CultureInfo.CurrentCulture); }
                xml.WriteStartElement("Data", SpreadsheetNs);
                xml.WriteAttributeString("Type", SpreadsheetNs, type);
                xml.WriteString(text);
                xml.WriteEndElement();
            }
            xml.WriteEndElement();
        }
    }
}
