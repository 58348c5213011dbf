// Stand-in for Gizmox.WebGUI.Common.Gateways.GatewayReference: the address of a request that the
// web host hands to a control's ProcessGatewayRequest with the given action.
using Gizmox.WebGUI.Forms;

namespace Gizmox.WebGUI.Common.Gateways
{
    public class GatewayReference
    {
        public GatewayReference(Control control, string action)
        {
        }
    }
}
