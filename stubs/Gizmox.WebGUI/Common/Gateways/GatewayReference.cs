// Stand-in for Gizmox.WebGUI.Common.Gateways.GatewayReference: the address of a request that the
// web host hands to a control's (or a registered component's) ProcessGatewayRequest with the given action.
using Gizmox.WebGUI.Forms;

namespace Gizmox.WebGUI.Common.Gateways
{
    public class GatewayReference
    {
        public GatewayReference(Control control, string action)
        {
        }

        public GatewayReference(Component component, string action)
        {
            Component = component;
            Action = action;
        }

        /// <summary>The registered component the request goes to (null for a control's reference).</summary>
        public Component Component { get; }

        /// <summary>The action the request names.</summary>
        public string Action { get; }
    }
}
