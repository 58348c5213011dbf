// Stand-in for Telerik Reporting's report documents: a report or a book of reports, each listing the reports it prints.
using System.Collections.ObjectModel;

namespace Telerik.Reporting
{
    public interface IReportDocument
    {
        ReportCollection Reports { get; }
    }

    public class ReportCollection : Collection<Report>
    {
    }

    /// <summary>Reports printed one after the other, as one document.</summary>
    public class ReportBook : IReportDocument
    {
        public ReportCollection Reports { get; } = new ReportCollection();
    }
}
