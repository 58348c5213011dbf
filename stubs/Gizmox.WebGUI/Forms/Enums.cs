// Stand-in for the Gizmox.WebGUI.Forms enums that have a System.Windows.Forms namesake: the same
// names with the same values, so a cast carries them onto the WinForms properties.
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public enum DockStyle
    {
        None = (int)SWF.DockStyle.None, Top = (int)SWF.DockStyle.Top, Bottom = (int)SWF.DockStyle.Bottom,
        Left = (int)SWF.DockStyle.Left, Right = (int)SWF.DockStyle.Right, Fill = (int)SWF.DockStyle.Fill
    }

    [System.Flags]
    public enum AnchorStyles
    {
        None = (int)SWF.AnchorStyles.None, Top = (int)SWF.AnchorStyles.Top, Bottom = (int)SWF.AnchorStyles.Bottom,
        Left = (int)SWF.AnchorStyles.Left, Right = (int)SWF.AnchorStyles.Right
    }

    public enum BorderStyle
    {
        None = (int)SWF.BorderStyle.None, FixedSingle = (int)SWF.BorderStyle.FixedSingle, Fixed3D = (int)SWF.BorderStyle.Fixed3D
    }

    public enum ImageLayout
    {
        None = (int)SWF.ImageLayout.None, Tile = (int)SWF.ImageLayout.Tile, Center = (int)SWF.ImageLayout.Center,
        Stretch = (int)SWF.ImageLayout.Stretch, Zoom = (int)SWF.ImageLayout.Zoom
    }

    public enum FlowDirection
    {
        LeftToRight = (int)SWF.FlowDirection.LeftToRight, TopDown = (int)SWF.FlowDirection.TopDown,
        RightToLeft = (int)SWF.FlowDirection.RightToLeft, BottomUp = (int)SWF.FlowDirection.BottomUp
    }

    public enum PictureBoxSizeMode
    {
        Normal = (int)SWF.PictureBoxSizeMode.Normal, StretchImage = (int)SWF.PictureBoxSizeMode.StretchImage,
        AutoSize = (int)SWF.PictureBoxSizeMode.AutoSize, CenterImage = (int)SWF.PictureBoxSizeMode.CenterImage,
        Zoom = (int)SWF.PictureBoxSizeMode.Zoom
    }

    public enum ScrollBars
    {
        None = (int)SWF.ScrollBars.None, Horizontal = (int)SWF.ScrollBars.Horizontal,
        Vertical = (int)SWF.ScrollBars.Vertical, Both = (int)SWF.ScrollBars.Both
    }

    public enum FlatStyle
    {
        Flat = (int)SWF.FlatStyle.Flat, Popup = (int)SWF.FlatStyle.Popup, Standard = (int)SWF.FlatStyle.Standard, System = (int)SWF.FlatStyle.System
    }

    public enum FormBorderStyle
    {
        None = (int)SWF.FormBorderStyle.None, FixedSingle = (int)SWF.FormBorderStyle.FixedSingle,
        Fixed3D = (int)SWF.FormBorderStyle.Fixed3D, FixedDialog = (int)SWF.FormBorderStyle.FixedDialog,
        Sizable = (int)SWF.FormBorderStyle.Sizable, FixedToolWindow = (int)SWF.FormBorderStyle.FixedToolWindow,
        SizableToolWindow = (int)SWF.FormBorderStyle.SizableToolWindow
    }

    public enum FormStartPosition
    {
        Manual = (int)SWF.FormStartPosition.Manual, CenterScreen = (int)SWF.FormStartPosition.CenterScreen,
        WindowsDefaultLocation = (int)SWF.FormStartPosition.WindowsDefaultLocation,
        WindowsDefaultBounds = (int)SWF.FormStartPosition.WindowsDefaultBounds, CenterParent = (int)SWF.FormStartPosition.CenterParent
    }

    public enum Day
    {
        Monday = (int)SWF.Day.Monday, Tuesday = (int)SWF.Day.Tuesday, Wednesday = (int)SWF.Day.Wednesday, Thursday = (int)SWF.Day.Thursday,
        Friday = (int)SWF.Day.Friday, Saturday = (int)SWF.Day.Saturday, Sunday = (int)SWF.Day.Sunday
    }

    public enum MessageBoxButtons
    {
        OK = (int)SWF.MessageBoxButtons.OK, OKCancel = (int)SWF.MessageBoxButtons.OKCancel,
        AbortRetryIgnore = (int)SWF.MessageBoxButtons.AbortRetryIgnore, YesNoCancel = (int)SWF.MessageBoxButtons.YesNoCancel,
        YesNo = (int)SWF.MessageBoxButtons.YesNo, RetryCancel = (int)SWF.MessageBoxButtons.RetryCancel
    }

    public enum MessageBoxIcon
    {
        None = (int)SWF.MessageBoxIcon.None, Error = (int)SWF.MessageBoxIcon.Error, Question = (int)SWF.MessageBoxIcon.Question,
        Warning = (int)SWF.MessageBoxIcon.Warning, Information = (int)SWF.MessageBoxIcon.Information
    }

    public enum DialogResult
    {
        None = (int)SWF.DialogResult.None, OK = (int)SWF.DialogResult.OK, Cancel = (int)SWF.DialogResult.Cancel,
        Abort = (int)SWF.DialogResult.Abort, Retry = (int)SWF.DialogResult.Retry, Ignore = (int)SWF.DialogResult.Ignore,
        Yes = (int)SWF.DialogResult.Yes, No = (int)SWF.DialogResult.No
    }

    public enum DataGridViewContentAlignment
    {
        NotSet = (int)SWF.DataGridViewContentAlignment.NotSet,
        TopLeft = (int)SWF.DataGridViewContentAlignment.TopLeft, TopCenter = (int)SWF.DataGridViewContentAlignment.TopCenter,
        TopRight = (int)SWF.DataGridViewContentAlignment.TopRight, MiddleLeft = (int)SWF.DataGridViewContentAlignment.MiddleLeft,
        MiddleCenter = (int)SWF.DataGridViewContentAlignment.MiddleCenter, MiddleRight = (int)SWF.DataGridViewContentAlignment.MiddleRight,
        BottomLeft = (int)SWF.DataGridViewContentAlignment.BottomLeft, BottomCenter = (int)SWF.DataGridViewContentAlignment.BottomCenter,
        BottomRight = (int)SWF.DataGridViewContentAlignment.BottomRight
    }

    public enum DataGridViewAutoSizeColumnMode
    {
        NotSet = (int)SWF.DataGridViewAutoSizeColumnMode.NotSet, None = (int)SWF.DataGridViewAutoSizeColumnMode.None,
        AllCells = (int)SWF.DataGridViewAutoSizeColumnMode.AllCells,
        AllCellsExceptHeader = (int)SWF.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader,
        DisplayedCells = (int)SWF.DataGridViewAutoSizeColumnMode.DisplayedCells,
        DisplayedCellsExceptHeader = (int)SWF.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader,
        ColumnHeader = (int)SWF.DataGridViewAutoSizeColumnMode.ColumnHeader, Fill = (int)SWF.DataGridViewAutoSizeColumnMode.Fill
    }

    public enum DataGridViewTriState
    {
        NotSet = (int)SWF.DataGridViewTriState.NotSet, True = (int)SWF.DataGridViewTriState.True, False = (int)SWF.DataGridViewTriState.False
    }

    public enum DataGridViewCellBorderStyle
    {
        Custom = (int)SWF.DataGridViewCellBorderStyle.Custom, Single = (int)SWF.DataGridViewCellBorderStyle.Single,
        Raised = (int)SWF.DataGridViewCellBorderStyle.Raised, Sunken = (int)SWF.DataGridViewCellBorderStyle.Sunken,
        None = (int)SWF.DataGridViewCellBorderStyle.None,
        SingleVertical = (int)SWF.DataGridViewCellBorderStyle.SingleVertical,
        RaisedVertical = (int)SWF.DataGridViewCellBorderStyle.RaisedVertical,
        SunkenVertical = (int)SWF.DataGridViewCellBorderStyle.SunkenVertical,
        SingleHorizontal = (int)SWF.DataGridViewCellBorderStyle.SingleHorizontal,
        RaisedHorizontal = (int)SWF.DataGridViewCellBorderStyle.RaisedHorizontal,
        SunkenHorizontal = (int)SWF.DataGridViewCellBorderStyle.SunkenHorizontal
    }

    public enum DataGridViewColumnHeadersHeightSizeMode
    {
        EnableResizing = (int)SWF.DataGridViewColumnHeadersHeightSizeMode.EnableResizing,
        DisableResizing = (int)SWF.DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
        AutoSize = (int)SWF.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    }
}
