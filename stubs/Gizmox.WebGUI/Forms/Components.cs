// Stand-in for the Gizmox.WebGUI.Forms components with a System.Windows.Forms namesake: context
// menus and their items (with the icon Gizmox shows beside an item), timers and tool tips.
using System;
using Gizmox.WebGUI.Common.Resources;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public class ContextMenu : SWF.ContextMenu
    {
    }

    public class MenuItem : SWF.MenuItem
    {
        /// <summary>The icon shown beside the item; WinForms menus show text only, so it is kept.</summary>
        public ResourceHandle Icon { get; set; }
    }

    public delegate void MenuEventHandler(object objSource, MenuItemEventArgs objArgs);

    public class MenuItemEventArgs : EventArgs
    {
        public MenuItemEventArgs(MenuItem menuItem, object member)
        {
            MenuItem = menuItem;
            Member = member;
        }

        public MenuItem MenuItem { get; }

        /// <summary>The element the menu was opened on (e.g. a ScheduleBoxEvent).</summary>
        public object Member { get; }
    }

    public class Timer : SWF.Timer
    {
    }

    public class ToolTip : SWF.ToolTip
    {
    }
}
