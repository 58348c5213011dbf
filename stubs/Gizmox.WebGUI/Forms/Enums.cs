// Stand-in for the Gizmox.WebGUI.Forms enums that have a System.Windows.Forms namesake: the same
// names with the same values, so a cast carries them onto the WinForms properties. Only the values
// the screens use are named.
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public enum DockStyle
    {
        /// <summary>
        /// Unlike the WinForms enum, None is not named here, yet a zero value such as a field's
        /// default still casts to SWF.DockStyle.None.
        /// </summary>
        Top = (int)SWF.DockStyle.Top, Bottom = (int)SWF.DockStyle.Bottom, Fill = (int)SWF.DockStyle.Fill
    }

    [System.Flags]
    public enum AnchorStyles
    {
        Top = (int)SWF.AnchorStyles.Top, Bottom = (int)SWF.AnchorStyles.Bottom,
        Left = (int)SWF.AnchorStyles.Left, Right = (int)SWF.AnchorStyles.Right
    }

    public enum BorderStyle
    {
        FixedSingle = (int)SWF.BorderStyle.FixedSingle, Fixed3D = (int)SWF.BorderStyle.Fixed3D
    }

    public enum ImageLayout
    {
        Center = (int)SWF.ImageLayout.Center
    }

    public enum FlowDirection
    {
        LeftToRight = (int)SWF.FlowDirection.LeftToRight
    }

    public enum PictureBoxSizeMode
    {
        StretchImage = (int)SWF.PictureBoxSizeMode.StretchImage
    }

    public enum ScrollBars
    {
        Vertical = (int)SWF.ScrollBars.Vertical
    }

    public enum FlatStyle
    {
        Flat = (int)SWF.FlatStyle.Flat
    }

    public enum FormBorderStyle
    {
        None = (int)SWF.FormBorderStyle.None
    }

    public enum FormStartPosition
    {
        CenterScreen = (int)SWF.FormStartPosition.CenterScreen
    }

    public enum Day
    {
        Monday = (int)SWF.Day.Monday
    }

    public enum MessageBoxButtons
    {
        OK = (int)SWF.MessageBoxButtons.OK
    }

    public enum MessageBoxIcon
    {
        None = (int)SWF.MessageBoxIcon.None, Warning = (int)SWF.MessageBoxIcon.Warning
    }

    public enum DialogResult
    {
        None = (int)SWF.DialogResult.None
    }

    public enum DataGridViewContentAlignment
    {
        MiddleCenter = (int)SWF.DataGridViewContentAlignment.MiddleCenter
    }

    public enum DataGridViewAutoSizeColumnMode
    {
        Fill = (int)SWF.DataGridViewAutoSizeColumnMode.Fill
    }

    public enum DataGridViewTriState
    {
        True = (int)SWF.DataGridViewTriState.True
    }

    public enum DataGridViewCellBorderStyle
    {
        None = (int)SWF.DataGridViewCellBorderStyle.None
    }

    public enum DataGridViewColumnHeadersHeightSizeMode
    {
        EnableResizing = (int)SWF.DataGridViewColumnHeadersHeightSizeMode.EnableResizing
    }
}
