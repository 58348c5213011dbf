// Stand-in for Gizmox.WebGUI.Forms.MessageBox. In the web host a message box does not stop the
// code that shows it; here it is a modeless window with the message and an OK button (the only
// buttons the screens ask for), and Show returns at once (DialogResult.None). OK closes it.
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
            if (icon == MessageBoxIcon.Warning) layout.Controls.Add(new SWF.PictureBox { Image = SystemIcons.Warning.ToBitmap(), SizeMode = SWF.PictureBoxSizeMode.AutoSize });
            layout.Controls.Add(new SWF.Label { Text = text, AutoSize = true, MaximumSize = new Size(500, 0) });
            var row = new SWF.FlowLayoutPanel { AutoSize = true, Anchor = SWF.AnchorStyles.Right };
            var button = new SWF.Button { Text = "OK" };
            button.Click += (s, e) => box.Close();
            row.Controls.Add(button);
            layout.Controls.Add(row);
            box.Controls.Add(layout);
            box.Show();
            return DialogResult.None;
        }
    }
}
