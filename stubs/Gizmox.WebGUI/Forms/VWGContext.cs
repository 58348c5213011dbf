// Stand-in for the Gizmox application context. A desktop process is one session, whose id is made
// once per process. Under a web host the request's own session and HttpContext are used.
// Arguments are the request's query under a web host, else the process's name=value arguments.
using System;
using System.Collections.Specialized;
using System.Web;
using Gizmox.WebGUI.Common.Interfaces;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public sealed class VWGContext : IContext, IApplicationContext
    {
        public static VWGContext Current { get; } = new VWGContext();

        private readonly ProcessSession processSession = new ProcessSession();

        private VWGContext()
        {
        }

        public ISessionHandle Session =>
            HttpContext?.Session != null ? new WebSession(HttpContext.Session) : (ISessionHandle)processSession;

        public HttpContext HttpContext => HttpContext.Current;

        public HttpServerUtility Server => HttpContext?.Server;

        public NameValueCollection Arguments
        {
            get
            {
                if (HttpContext != null) return HttpContext.Request.QueryString;
                var args = new NameValueCollection();
                foreach (var arg in Environment.GetCommandLineArgs())
                {
                    var i = arg.IndexOf('=');
                    if (i > 0) args[arg.Substring(0, i)] = arg.Substring(i + 1);
                }
                return args;
            }
        }

        /// <summary>Redirects the web request; a desktop process has no address to leave.</summary>
        public void Redirect(string url) => HttpContext?.Response.Redirect(url, false);

        public void SetFocused(Control control, bool focused)
        {
            if (focused && control is SWF.Control c && !c.Focused) c.Focus();
        }

        private sealed class ProcessSession : ISessionHandle
        {
            public string SessionID { get; } = Guid.NewGuid().ToString("N");
        }

        private sealed class WebSession : ISessionHandle
        {
            private readonly System.Web.SessionState.HttpSessionState session;

            public WebSession(System.Web.SessionState.HttpSessionState session)
            {
                this.session = session;
            }

            public string SessionID => session.SessionID;
        }
    }
}
