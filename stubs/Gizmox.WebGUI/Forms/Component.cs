// Stand-in for Gizmox.WebGUI.Forms.Component (the web UI host is not rebuilt): a component registers itself with
// the host so that the host's gateway requests reach it (ProcessGatewayRequest); with no host, registering does nothing.
using System.Web;
using Gizmox.WebGUI.Common.Interfaces;

namespace Gizmox.WebGUI.Forms
{
    public class Component : System.ComponentModel.Component
    {
        protected void RegisterSelf()
        {
        }

        protected void UnRegisterSelf()
        {
        }

        protected virtual IGatewayHandler ProcessGatewayRequest(HttpContext objHttpContext, string strAction)
        {
            return null;
        }
    }
}
