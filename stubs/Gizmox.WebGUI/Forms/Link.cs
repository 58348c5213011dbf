// Stand-in for Gizmox.WebGUI.Forms.Link and VWGClientContext: in the web host they open an address
// in the browser and run script there. No browser runs here, so addresses and scripts are dropped.
using Gizmox.WebGUI.Common;
using Gizmox.WebGUI.Common.Gateways;

namespace Gizmox.WebGUI.Forms
{
    public static class Link
    {
        public static void Open(string url)
        {
        }

        public static void Open(GatewayReference reference, LinkParameters parameters)
        {
        }
    }

    public sealed class VWGClientContext
    {
        public static VWGClientContext Current { get; } = new VWGClientContext();

        private VWGClientContext()
        {
        }

        /// <summary>Runs a script in the browser; with no browser there is nothing to run it.</summary>
        public void Invoke(string script)
        {
        }
    }
}
