// Stand-in for SpreadsheetLight's SLTable, SLTableStyleTypeValues and SLCellPointRange: an Excel table over a range
// whose first row holds the column names.
namespace SpreadsheetLight
{
    /// <summary>Excel's built-in table styles (written as TableStyle&lt;name&gt;).</summary>
    public enum SLTableStyleTypeValues
    {
        /// <summary>
        /// This stub lists four of Excel's built-in table styles; SpreadsheetLight's enum offers
        /// the full range of Light, Medium and Dark ones.
        /// </summary>
        Light9,
        Medium2,
        Medium9,
        Dark1,
    }

    public class SLTable
    {
        internal SLTable(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex)
        {
            Range = new SLCellPointRange(startRowIndex, startColumnIndex, endRowIndex, endColumnIndex);
        }

        internal SLCellPointRange Range { get; }
        internal string StyleName { get; private set; } = "TableStyleMedium9";

        public bool HasBandedColumns { get; set; }
        public bool HasBandedRows { get; set; }

        public void SetTableStyle(SLTableStyleTypeValues tableStyle) => StyleName = "TableStyle" + tableStyle;
    }

    public class SLCellPointRange
    {
        public SLCellPointRange(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex)
        {
            StartRowIndex = startRowIndex;
            StartColumnIndex = startColumnIndex;
            EndRowIndex = endRowIndex;
            EndColumnIndex = endColumnIndex;
        }

        public int StartRowIndex { get; }
        public int StartColumnIndex { get; }
        public int EndRowIndex { get; }
        public int EndColumnIndex { get; }
    }
}
