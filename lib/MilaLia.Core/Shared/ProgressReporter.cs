using System;

namespace MilaLia.Core.Shared
{
    /// <summary>
    /// A long job's progress bar: the job sets the bar's range, then reports each step's value
    /// with a message (the log line) and a status (the short caption). OnReportProgress, set by
    /// whoever shows the bar, is told of every change.
    /// </summary>
    public class ProgressReporter
    {
        public int Minimum { get; private set; }
        public int Maximum { get; private set; } = 100;
        public int Value { get; private set; }
        public string Message { get; private set; } = "";
        public string Status { get; private set; } = "";

        public Action<ProgressReporter> OnReportProgress;

        /// <summary>Sets the bar's range and puts it back at its start.</summary>
        public void SetMinMax(int min, int max)
        {
            if (max < min) throw new ArgumentException("The maximum is below the minimum.", nameof(max));
            Minimum = min;
            Maximum = max;
            Value = min;
            OnReportProgress?.Invoke(this);
        }

        public void SetMinMaxProgressBar(int min, int max)
        {
            SetMinMax(min, max);
        }

        /// <summary>Moves the bar to value (kept within the range); a message or status left empty keeps the last one.</summary>
        public void ReportProgress(int value, string message = "", string status = "")
        {
            Value = Math.Max(Minimum, Math.Min(Maximum, value));
            if (!string.IsNullOrEmpty(message)) Message = message;
            if (!string.IsNullOrEmpty(status)) Status = status;
            OnReportProgress?.Invoke(this);
        }
    }
}
