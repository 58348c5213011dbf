using System.Drawing;

namespace MilaLia.Core.Relatorios.Extensibility
{
    /// <summary>
    /// Base of the reports that share the maker's report look: the colours their headers use.
    /// </summary>
    public class Styler : Telerik.Reporting.Report
    {
        /// <summary>Background of report header boxes: the green of the PAA reports' table headers.</summary>
        public static Color CorFundoCabecalho { get; } = Color.FromArgb(75, 152, 127);
    }
}
