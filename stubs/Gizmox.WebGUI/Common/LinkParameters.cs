// Stand-in for Gizmox.WebGUI.Common.LinkParameters: how Link.Open opens its address.
namespace Gizmox.WebGUI.Common
{
    public class LinkParameters
    {
        /// <summary>The browser window to open in, e.g. "_self" or "_blank".</summary>
        public string Target { get; set; }
    }
}
