// Stand-in for the Gizmox.WebGUI.Forms value types the designers set: Padding (carried onto the
// WinForms Padding), BorderColor (accepted, not drawn) and Cursors (the WinForms cursors).
using System.Drawing;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public struct Padding
    {
        public int Left, Top, Right, Bottom;

        public Padding(int left, int top, int right, int bottom)
        {
            Left = left;
            Top = top;
            Right = right;
            Bottom = bottom;
        }

        public static implicit operator SWF.Padding(Padding p) => new SWF.Padding(p.Left, p.Top, p.Right, p.Bottom);
    }

    /// <summary>The colour of a control's border; WinForms draws no coloured borders, so it is only accepted.</summary>
    public struct BorderColor
    {
        public BorderColor(Color color)
        {
        }

        public static implicit operator BorderColor(Color color) => new BorderColor(color);
    }

    public static class Cursors
    {
        public static SWF.Cursor Hand => SWF.Cursors.Hand;
    }
}
