// Stand-in for Gizmox.WebGUI.Forms.MessageBox. In the web host a message box does not stop the
// code that shows it; here it is a modeless window with the message and its buttons, and Show
// returns at once (DialogResult.None). The window closes when a button is pressed.
using System.Drawing;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public static class MessageBox
    {
        public static DialogResult Show(string text, string caption)
        {
            return Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.None);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            var box = new SWF.Form
            {
                Text = caption,
                FormBorderStyle = SWF.FormBorderStyle.FixedDialog,
                StartPosition = SWF.FormStartPosition.CenterScreen,
                MinimizeBox = false,
                MaximizeBox = false,
                ShowInTaskbar = false,
                AutoSize = true,
                AutoSizeMode = SWF.AutoSizeMode.GrowAndShrink,
                Padding = new SWF.Padding(12)
            };
            var layout = new SWF.FlowLayoutPanel { FlowDirection = SWF.FlowDirection.TopDown, AutoSize = true, Dock = SWF.DockStyle.Fill };
            var icons = new[] { SystemIcons.Error, SystemIcons.Question, SystemIcons.Warning, SystemIcons.Information };
            var kinds = new[] { MessageBoxIcon.Error, MessageBoxIcon.Question, MessageBoxIcon.Warning, MessageBoxIcon.Information };
            var kind = System.Array.IndexOf(kinds, icon);
            if (kind >= 0) layout.Controls.Add(new SWF.PictureBox { Image = icons[kind].ToBitmap(), SizeMode = SWF.PictureBoxSizeMode.AutoSize });
            layout.Controls.Add(new SWF.Label { Text = text, AutoSize = true, MaximumSize = new Size(500, 0) });
            var row = new SWF.FlowLayoutPanel { AutoSize = true, Anchor = SWF.AnchorStyles.Right };
            foreach (var answer in Answers(buttons))
            {
                var button = new SWF.Button { Text = answer.ToString(), DialogResult = (SWF.DialogResult)answer };
                button.Click += (s, e) => box.Close();
                row.Controls.Add(button);
            }
            layout.Controls.Add(row);
            box.Controls.Add(layout);
            box.Show();
            return DialogResult.None;
        }

        private static DialogResult[] Answers(MessageBoxButtons buttons)
        {
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: return new[] { DialogResult.OK, DialogResult.Cancel };
                case MessageBoxButtons.AbortRetryIgnore: return new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                case MessageBoxButtons.YesNoCancel: return new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                case MessageBoxButtons.YesNo: return new[] { DialogResult.Yes, DialogResult.No };
                case MessageBoxButtons.RetryCancel: return new[] { DialogResult.Retry, DialogResult.Cancel };
                default: return new[] { DialogResult.OK };
            }
        }
    }
}
