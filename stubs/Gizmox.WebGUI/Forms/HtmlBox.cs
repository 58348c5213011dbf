// Stand-in for Gizmox.WebGUI.Forms.HtmlBox, which shows HTML in the browser. With no browser
// here it is a plain panel that shows the HTML's text (tags left out) in its font and colour.
using System.Drawing;
using System.Net;
using System.Text.RegularExpressions;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public class HtmlBox : Panel
    {
        private string html = "";

        public HtmlBox()
        {
            SetStyle(SWF.ControlStyles.SupportsTransparentBackColor | SWF.ControlStyles.ResizeRedraw, true);
        }

        public string ContentType { get; set; }

        public string Html
        {
            get => html;
            set { html = value ?? ""; Invalidate(); }
        }

        /// <summary>The text of the HTML: line breaks for br/p/div, no tags, entities decoded.</summary>
        private string PlainText =>
            WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(html, @"<\s*(br|/p|/div)\b[^>]*>", "\n", RegexOptions.IgnoreCase), "<[^>]*>", "")).Trim();

        protected override void OnPaint(SWF.PaintEventArgs e)
        {
            base.OnPaint(e);
            using (var brush = new SolidBrush(ForeColor))
                e.Graphics.DrawString(PlainText, Font, brush, ClientRectangle);
        }
    }
}
