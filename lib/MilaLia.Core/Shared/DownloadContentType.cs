using System.ComponentModel;

namespace MilaLia.Core.Shared
{
    /// <summary>Kinds of file sent to the browser; GetDescription() gives the MIME type where there is one.</summary>
    public enum DownloadContentType
    {
        [Description("application/pdf")] PDF,
        [Description("application/vnd.ms-excel")] Excel,
        [Description("application/msword")] Word,
        [Description("application/rtf")] Rtf,
        [Description("application/vnd.openxmlformats-officedocument.wordprocessingml.document")] DOCX,
        [Description("application/vnd.ms-excel")] XLS,
        [Description("application/vnd.openxmlformats-officedocument.wordprocessingml.document")] WORD2007,
        [Description("application/vnd.ms-excel")] EXCEL97,
        [Description("application/octet-stream")] Download,
        Online,
        Print
    }
}
