// Stand-in for the rendering entry of Telerik Reporting (ReportProcessor, InstanceReportSource).
// Rendering is not available here: RenderReport refuses with NotSupportedException.
using System;
using System.Collections;

namespace Telerik.Reporting
{
    public class InstanceReportSource
    {
        public IReportDocument ReportDocument { get; set; }
    }
}

namespace Telerik.Reporting.Processing
{
    public class RenderingResult
    {
        public byte[] DocumentBytes { get; }
    }

    public class ReportProcessor
    {
        public RenderingResult RenderReport(string format, InstanceReportSource reportSource, Hashtable deviceInfo)
        {
            throw new NotSupportedException("The Telerik.Reporting stand-in holds reports but does not render them (" + format + ").");
        }
    }
}
