// Stand-in for the Gizmox.WebGUI.Common.Interfaces the parts use: the context of a running
// application (its session and, when hosted on the web, its HttpContext), gateway handlers and
// client events.
using System.Collections.Specialized;
using System.Web;
using Gizmox.WebGUI.Forms;

namespace Gizmox.WebGUI.Common.Interfaces
{
    public interface IContext
    {
        ISessionHandle Session { get; }
        /// <summary>The current web request; null when no web host runs the application.</summary>
        HttpContext HttpContext { get; }
        HttpServerUtility Server { get; }
        /// <summary>The arguments the application was opened with (the address's query).</summary>
        NameValueCollection Arguments { get; }
        /// <summary>Sends the client to another address.</summary>
        void Redirect(string url);
    }

    public interface IApplicationContext
    {
        void SetFocused(Control control, bool focused);
    }

    public interface ISessionHandle
    {
        string SessionID { get; }
    }

    /// <summary>What a gateway request hands on to; null when the request has been answered.</summary>
    public interface IGatewayHandler
    {
    }

    /// <summary>An event sent by the client, with its named attributes.</summary>
    public interface IEvent
    {
        string Type { get; }
        string this[string name] { get; }
    }
}
