using System;
using System.Drawing;
using Gizmox.WebGUI.Forms;
using MilaLia.Core.Extensions;
using Timer = Gizmox.WebGUI.Forms.Timer;

namespace MilaLia.Gizmox
{
	/// <summary>
	/// The popup shown while an async task of UserControlBase runs: it counts the seconds, and closes
	/// on CloseProgress or, at the latest, after the task's maximum seconds. One popup at a time.
	/// </summary>
	public class ProgressPopup : FormBase
	{
		private static ProgressPopup current;
		private readonly Timer timer = new Timer { Interval = 1000 };
		private readonly Label lblProgress;
		private readonly int maxSeconds;
		private int seconds;

		private ProgressPopup(int maxSeconds)
		{
			this.maxSeconds = maxSeconds;
			lblProgress = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
			Controls.Add(lblProgress);
			ClientSize = new Size(260, 60);
			Text = "A processar";
			ShowProgressText();
			timer.Tick += Timer_Tick;
			timer.Start();
		}

		public static void ShowProgress(int maxSeconds)
		{
			CloseProgress();
			current = new ProgressPopup(maxSeconds);
			current.Show();
		}

		public static void CloseProgress()
		{
			if (current == null) return;
			var popup = current;
			current = null;
			popup.timer.Dispose();
			popup.Close();
			popup.Dispose();
		}

		private void Timer_Tick(object sender, EventArgs e)
		{
			seconds++;
			if (seconds >= maxSeconds)
			{
				if (current == this) CloseProgress();
				return;
			}
			ShowProgressText();
		}

		private void ShowProgressText()
		{
			lblProgress.Text = "A processar... {0} s".FormatWith(seconds);
		}
	}
}
