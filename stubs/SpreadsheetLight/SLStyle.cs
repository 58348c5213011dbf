// Stand-in for SpreadsheetLight's SLStyle, SLAlignment and SLNamedCellStyleValues: the look of a cell (horizontal
// alignment, font and fill colours, number format), written to the workbook's stylesheet on save.
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    public class SLAlignment
    {
        public HorizontalAlignmentValues? Horizontal { get; set; }
    }

    /// <summary>Excel's built-in cell styles (Good, Bad, Neutral: their fill and font colours; Normal: neither).</summary>
    public enum SLNamedCellStyleValues
    {
        Normal,
        Good,
        Bad,
        Neutral,
    }

    public class SLStyle
    {
        public SLAlignment Alignment { get; set; } = new SLAlignment();

        /// <summary>ARGB hex of the font colour; null for the default.</summary>
        internal string FontColor { get; set; }

        /// <summary>ARGB hex of the solid fill; null for none.</summary>
        internal string FillColor { get; set; }

        /// <summary>Excel's built-in number format (14: a short date); 0 for General.</summary>
        internal uint NumberFormatId { get; set; }

        public void ApplyNamedCellStyle(SLNamedCellStyleValues namedCellStyle)
        {
            switch (namedCellStyle)
            {
                case SLNamedCellStyleValues.Good: FillColor = "FFC6EFCE"; FontColor = "FF006100"; break;
                case SLNamedCellStyleValues.Bad: FillColor = "FFFFC7CE"; FontColor = "FF9C0006"; break;
                case SLNamedCellStyleValues.Neutral: FillColor = "FFFFEB9C"; FontColor = "FF9C5700"; break;
                default: FillColor = null; FontColor = null; break;
            }
        }

        internal SLStyle Clone() => new SLStyle
        {
            Alignment = new SLAlignment { Horizontal = Alignment?.Horizontal },
            FontColor = FontColor,
            FillColor = FillColor,
            NumberFormatId = NumberFormatId,
        };

        /// <summary>Styles with the same key share one cell format in the stylesheet.</summary>
        internal string Key => Alignment?.Horizontal + "|" + FontColor + "|" + FillColor + "|" + NumberFormatId;
    }
}
