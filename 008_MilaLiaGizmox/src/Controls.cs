/*
 * Provides web UI building blocks: a panel with public scrolling members, a user-control base and
 * an empty theme subclass. The base control reads its session id and runs the Styler when it
 * loads, and it leaves the bus when it is disposed. Downloads happen in two steps. SendFile stores
 * the bytes, name and content type in fields and opens a gateway link. The browser's request to
 * that link reaches ProcessGatewayRequest, which writes the stored data. Background work runs on a
 * new thread while a timer polls a shared flag, which the work must set through
 * SetAsyncTaskAsFinished before the follow-up runs.
 */
using Gizmox.WebGUI.Common;
using Gizmox.WebGUI.Common.Gateways;
using Gizmox.WebGUI.Common.Interfaces;
using Gizmox.WebGUI.Forms;
using System;
using System.ComponentModel;
using System.IO;
using System.Threading;
using System.Web;
using MilaLia.Core.Bus;
using MilaLia.Core.Extensions;
using MilaLia.Core.Shared;
using MilaLia.Gizmox.Style;
using Timer = Gizmox.WebGUI.Forms.Timer;

namespace MilaLia.Gizmox
{
	public class ScrollablePanel : Panel
	{
		public void ScrollHorizontallyTo(int pixels)
		{
			ScrollLeft = pixels;
		}
		public void ScrollVerticallyTo(int pixels)
		{
			ScrollTop = pixels;
		}
		public bool HorizontalScrollVisible
		{
			get { return HScroll; }
			set { HScroll = value; }
		}
		public bool VerticalScrollVisible
		{
			get { return VScroll; }
			set { VScroll = value; }
		}
	}

	public class UserControlBase : UserControl
	{
		protected readonly IBus Bus = WeakReferenceBus.Instance();
		protected readonly string ObjId = Guid.NewGuid().ToString();
		private string downloadType;
		private byte[] downloadBytes;
		private string downloadName;
		private bool taskFinished;
		private Action followUp;
		/// <summary>
		/// Opens the download link in the current window rather than in a new one.
		/// </summary>
		private readonly LinkParameters LinkParameters = new LinkParameters { Target = "_self" };

		protected bool IsInDesignMode
		{
			// DesignMode is not yet set while a constructor runs, so the license usage mode also
			// covers construction at design time.
			get { return DesignMode || LicenseManager.UsageMode == LicenseUsageMode.Designtime; }
		}

		protected UserControlBase()
		{
			this.Load += UserControlBase_Load;
			this.Disposed += UserControlBase_Dispose;
			// Stays empty when no context or session is available at load.
			SessionId = "";
		}

		private void UserControlBase_Load(object sender, EventArgs e)
		{
			if (Context != null)
				if (Context.Session != null)
					SessionId = Context.Session.SessionID;
			Styler.Apply(this);
		}

		private void ForceRestyle(Control c)
		{
			Styler.ForceApply(c);
		}

		private void UserControlBase_Dispose(object sender, EventArgs e)
		{
			Bus.Remove(this);
		}

		[Browsable(false)]
		public string SessionId { get; private set; }

		public void SetSessionId(string sessionId)
		{
			SessionId = sessionId;
		}

		protected ImageResourceHandle GetImageHandler(Stream imageData, string contentType)
		{
			return new ImageResourceHandle(imageData, contentType);
		}

		protected ImageResourceHandle GetImageHandler(byte[] imageData, string contentType)
		{
			return new ImageResourceHandle(imageData, contentType);
		}

		protected void SendFile(string filePath, string fileName, DownloadContentType contentType)
		{
			InnerStartDownload(File.ReadAllBytes(filePath), fileName, contentType);
		}

		protected void SendFile(byte[] bytes, string fileName, DownloadContentType contentType)
		{
			InnerStartDownload(bytes, fileName, contentType);
		}

		protected void SendFile(Stream fileStream, string fileName, DownloadContentType contentType)
		{
			InnerStartDownload(fileStream.ToByteArray(), fileName, contentType);
		}

		/// <summary>
		/// Only one pending download is kept, so a second call before the browser fetches the first
		/// replaces the stored bytes, name and type.
		/// </summary>
		private void InnerStartDownload(byte[] bytes, string fileName, DownloadContentType contentType)
		{
			downloadBytes = bytes;
			downloadName = fileName;
			downloadType = contentType.GetDescription();
			Link.Open(new GatewayReference(this, "empty"), LinkParameters);
		}

		/// <summary>
		/// The action name is not read: every gateway request on this control answers with the
		/// pending download as an attachment. The response is ended after the bytes, so nothing
		/// else is written to it.
		/// </summary>
		protected override IGatewayHandler ProcessGatewayRequest(HttpContext objContext, string strAction)
		{
			HttpResponse response = objContext.Response;
			response.ContentType = downloadType;
			response.AddHeader("content-disposition", "attachment; filename=\"" + downloadName + "\"");
			response.BinaryWrite(downloadBytes);
			response.End();
			return null;
		}

		/// <summary>
		/// The action must call SetAsyncTaskAsFinished when it is done. Until then each 5-second
		/// timer tick returns early and the progress popup stays. The flag and the follow-up are
		/// fields, so a second task started before the first finishes replaces the first one's
		/// follow-up.
		/// </summary>
		protected void StartAsyncTask(Action longRunningAction, Action followUpAction = null, int maxSeconds = 300)
		{
			taskFinished = false;
			followUp = followUpAction;
			var ts = new ThreadStart(longRunningAction);
			var thrd = new Thread(ts);
			var timr = new Timer { Interval = 5000, Enabled = true };
			thrd.Start();
			ProgressPopup.ShowProgress(maxSeconds);
			timr.Tick += FollowUp;
		}

		/// <summary>
		/// Works like the overload above, except that arg is handed to the action when the thread
		/// starts.
		/// </summary>
		protected void StartAsyncTask(Action<object> longRunningAction, object arg, Action followUpAction = null, int maxSeconds = 300)
		{
			taskFinished = false;
			followUp = followUpAction;
			var ts = new ParameterizedThreadStart(longRunningAction);
			var thrd = new Thread(ts);
			var tmr = new Timer { Interval = 5000, Enabled = true };
			thrd.Start(arg);
			ProgressPopup.ShowProgress(maxSeconds);
			tmr.Tick += FollowUp;
		}
		protected void SetAsyncTaskAsFinished()
		{
			taskFinished = true;
		}

		/// <summary>
		/// Runs on each timer tick. Once the flag is set, it stops and disposes its own timer,
		/// closes the popup and then runs the follow-up, if there is one.
		/// </summary>
		private void FollowUp(object sender, EventArgs e)
		{
			if (!taskFinished)
				return;
			var timr = (Timer)sender;
			timr.Tick -= FollowUp;
			timr.Dispose();
			ProgressPopup.CloseProgress();
			if (followUp != null)
				followUp();
		}
		/// <summary>
		/// The content is encoded as a JavaScript string before it goes inside the quoted literal,
		/// so quotes and line breaks in it do not end the script. The HTML is inserted into every
		/// editor instance on the page.
		/// </summary>
		protected void FckInsertAtCursor(string content)
		{
			VWGClientContext.Current.Invoke("for(var i in FCKeditorAPI.Instances)FCKeditorAPI.GetInstance(i).InsertHtml('{0}')".FormatWith(HttpUtility.JavaScriptStringEncode(content)));
		}
	}

	public class WgxTheme : global::Gizmox.WebGUI.Forms.Skins.Theme
	{
		public WgxTheme() : base()
		{
		}

		private void InitializeComponent()
		{
		}
	}
}
