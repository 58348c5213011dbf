// Stand-in for Gizmox.WebGUI.Forms.Component: a component that registers itself with the host's
// component factory so that a GatewayReference can reach it by its id, and answers the gateway
// requests sent to it (ProcessGatewayRequest).
using System.Collections.Concurrent;
using System.Threading;
using System.Web;
using Gizmox.WebGUI.Common.Interfaces;

namespace Gizmox.WebGUI.Forms
{
    public class Component : System.ComponentModel.Component
    {
        private static readonly ConcurrentDictionary<long, Component> Registered = new ConcurrentDictionary<long, Component>();
        private static long lastId;

        /// <summary>The id the component is registered under (0 while it is not registered).</summary>
        public long ID { get; private set; }

        /// <summary>The registered component with that id, or null.</summary>
        public static Component GetRegistered(long id) => Registered.TryGetValue(id, out var c) ? c : null;

        protected void RegisterSelf()
        {
            if (ID != 0) return;
            ID = Interlocked.Increment(ref lastId);
            Registered[ID] = this;
        }

        protected void UnRegisterSelf()
        {
            if (ID == 0) return;
            Registered.TryRemove(ID, out _);
            ID = 0;
        }

        /// <summary>Answers a request that a GatewayReference to this component sends; the web host calls it.</summary>
        protected virtual IGatewayHandler ProcessGatewayRequest(HttpContext objHttpContext, string strAction)
        {
            return null;
        }

        /// <summary>Hands a gateway request to the component (what the host does for a GatewayReference).</summary>
        public IGatewayHandler HandleGatewayRequest(HttpContext objHttpContext, string strAction) => ProcessGatewayRequest(objHttpContext, strAction);
    }
}
