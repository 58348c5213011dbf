// Stand-in for the Gizmox.WebGUI.Forms controls that have a System.Windows.Forms namesake: each
// derives from it and adds the Gizmox members the screens set (templates, styles, border colour,
// context), with Gizmox's enums mapped onto the WinForms ones. As in Gizmox, a control has no
// margin unless one is set.
using System.ComponentModel;
using System.Drawing;
using System.Web;
using Gizmox.WebGUI.Common.Interfaces;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public class Form : SWF.Form, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        Form Control.Form => this;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
    }

    public class UserControl : SWF.UserControl, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        /// <summary>
        /// Answers a request that a GatewayReference to this control sends; the web host calls it.
        /// </summary>
        protected virtual IGatewayHandler ProcessGatewayRequest(HttpContext objContext, string strAction)
        {
            return null;
        }
    }

    public class Panel : SWF.Panel, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        public new AnchorStyles Anchor { get => (AnchorStyles)base.Anchor; set => base.Anchor = (SWF.AnchorStyles)value; }
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        /// <summary>How far the content is scrolled to the left, in pixels.</summary>
        public int ScrollLeft
        {
            get => -AutoScrollPosition.X;
            set => AutoScrollPosition = new Point(value, ScrollTop);
        }

        /// <summary>How far the content is scrolled up, in pixels.</summary>
        public int ScrollTop
        {
            get => -AutoScrollPosition.Y;
            set => AutoScrollPosition = new Point(ScrollLeft, value);
        }
    }

    public class FlowLayoutPanel : SWF.FlowLayoutPanel, Control
    {
        public string CustomTemplate { get; set; } = "";
        /// <summary>
        /// Unlike Gizmox, which draws this colour as the control's border, this stub only keeps the
        /// value and nothing reads it back to paint, so a border colour set here has no visible
        /// effect.
        /// </summary>
        public BorderColor BorderColor { get; set; }
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        public new AnchorStyles Anchor { get => (AnchorStyles)base.Anchor; set => base.Anchor = (SWF.AnchorStyles)value; }
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        public new FlowDirection FlowDirection
        {
            get => (FlowDirection)base.FlowDirection;
            set => base.FlowDirection = (SWF.FlowDirection)value;
        }
    }

    public class Label : SWF.Label, Control
    {
        public string CustomTemplate { get; set; } = "";
        public BorderColor BorderColor { get; set; }
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        public new DockStyle Dock { get => (DockStyle)base.Dock; set => base.Dock = (SWF.DockStyle)value; }
        public new AnchorStyles Anchor { get => (AnchorStyles)base.Anchor; set => base.Anchor = (SWF.AnchorStyles)value; }
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class LinkLabel : SWF.LinkLabel, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class Button : SWF.Button, Control
    {
        public string CustomTemplate { get; set; } = "";
        public string CustomStyle { get; set; } = "";
        public BorderColor BorderColor { get; set; }
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        public new AnchorStyles Anchor { get => (AnchorStyles)base.Anchor; set => base.Anchor = (SWF.AnchorStyles)value; }
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        /// <summary>A WinForms button draws its own border, so this one is only kept.</summary>
        public BorderStyle BorderStyle { get; set; }

        public new ImageLayout BackgroundImageLayout
        {
            get => (ImageLayout)base.BackgroundImageLayout;
            set => base.BackgroundImageLayout = (SWF.ImageLayout)value;
        }
    }

    public class CheckBox : SWF.CheckBox, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class RadioButton : SWF.RadioButton, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class TextBox : SWF.TextBox, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class ComboBox : SWF.ComboBox, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class DateTimePicker : SWF.DateTimePicker, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class PictureBox : SWF.PictureBox, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        public new DockStyle Dock { get => (DockStyle)base.Dock; set => base.Dock = (SWF.DockStyle)value; }
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        public new BorderStyle BorderStyle
        {
            get => (BorderStyle)base.BorderStyle;
            set => base.BorderStyle = (SWF.BorderStyle)value;
        }

        public new PictureBoxSizeMode SizeMode
        {
            get => (PictureBoxSizeMode)base.SizeMode;
            set => base.SizeMode = (SWF.PictureBoxSizeMode)value;
        }
    }

    public class ListView : SWF.ListView, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class TabControl : SWF.TabControl, Control, ISupportInitialize
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        // The designer brackets its settings with these; layout waits until they are done.
        void ISupportInitialize.BeginInit() => SuspendLayout();

        void ISupportInitialize.EndInit() => ResumeLayout();
    }

    public class TabPage : SWF.TabPage, Control
    {
        public string CustomTemplate { get; set; } = "";
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;
    }

    public class ListViewItem : SWF.ListViewItem
    {
        public ListViewItem(string[] items) : base(items)
        {
        }
    }
}
