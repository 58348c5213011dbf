using System;

namespace MilaLia.Core.Shared
{
    /// <summary>Passes a long job's progress (a percentage and a message) and its errors to whoever shows them.</summary>
    public class ProgressReporter
    {
        /// <summary>The value that stands for "done".</summary>
        public int MaxProgress { get; set; } = 100;

        public Action<int, string> OnReportProgress;
        public Action<int, string> OnReportError;

        public void ReportProgress(int counter, int total)
        {
            ReportProgress(counter, total, "");
        }

        /// <summary>Reports counter of total as its share of MaxProgress, rounded up (3 of 7 gives 43); a total of 0 reports MaxProgress.</summary>
        public void ReportProgress(int counter, int total, string message)
        {
            ReportProgress(Share(counter, total), message);
        }

        public void ReportProgress(int percent, string message)
        {
            OnReportProgress?.Invoke(percent, message);
        }

        public void ReportError(int counter, int total, string message)
        {
            ReportError(Share(counter, total), message);
        }

        public void ReportError(int percent, string message)
        {
            OnReportError?.Invoke(percent, message);
        }

        private int Share(int counter, int total)
        {
            if (total == 0) return MaxProgress;
            return (int)Math.Ceiling((decimal)counter / total * MaxProgress);
        }
    }
}
