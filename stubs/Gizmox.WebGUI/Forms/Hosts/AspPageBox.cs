// Stand-in for Gizmox.WebGUI.Forms.Hosts.AspPageBox, which shows an ASP.NET page inside a screen
// and passes on the events that the page sends. No page runs here: it is a plain panel, and
// FireEvent is where a subclass receives the page's events.
using Gizmox.WebGUI.Common.Interfaces;

namespace Gizmox.WebGUI.Forms.Hosts
{
    public class AspPageBox : Panel
    {
        protected virtual void FireEvent(IEvent objEvent)
        {
        }
    }
}
