// Stand-in for Gizmox.WebGUI.Forms.Link and VWGClientContext: in the web host they open an address
// in the browser and run script there. No browser runs here, so Link keeps the last address it
// was asked to open, and scripts are dropped.
using Gizmox.WebGUI.Common;
using Gizmox.WebGUI.Common.Gateways;

namespace Gizmox.WebGUI.Forms
{
    public static class Link
    {
        /// <summary>The last address opened (a URL, or control/action for a gateway).</summary>
        public static string LastOpened { get; private set; }

        public static void Open(string url)
        {
            LastOpened = url;
        }

        public static void Open(GatewayReference reference, LinkParameters parameters)
        {
            LastOpened = reference.ToString();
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
