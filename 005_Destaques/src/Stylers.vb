' Applies a shared look to the module's buttons and grids. Each of the four button stylers sets
' its own icon and then calls FormatacaoComum for the layout, border and colours they share.
' DG_Styler builds three pt-PT cell styles, for alternating rows, column headers and normal rows.
' It applies them together with fixed sizing and row rules, unless the grid opts out through its
' custom template.
Imports System.Drawing
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms


Public Class Stylers

    Public Shared Sub BT_GravarStyler(C As Button, corFundo As Color)
        C.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.save)
        FormatacaoComum(C)
    End Sub
    Public Shared Sub BT_PreVisualizarStyler(C As Button, corFundo As Color)
        C.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.previsualizar)
        FormatacaoComum(C)
    End Sub
    Public Shared Sub BT_ApagarStyler(C As Button, corFundo As Color)
        C.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.delete)
        FormatacaoComum(C)
    End Sub
    Public Shared Sub BT_AddImgStyler(C As Button, corFundo As Color)
        C.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.AddImg)
        FormatacaoComum(C)
    End Sub

    ''' <summary>
    ''' A grid whose CustomTemplate equals "NoStyler" keeps its own settings; any other value,
    ''' including an empty one, gets the full style.
    ''' </summary>
    Public Shared Sub DG_Styler(c As DataGridView)
        Dim nostyler As String = "NoStyler"
        If c.CustomTemplate <> nostyler Then
            ' The pt-PT culture makes formatted cell values follow Portuguese number and date
            ' conventions in all three styles built here.
            Dim _provider As New Globalization.CultureInfo("pt-PT")
            Dim even As New DataGridViewCellStyle()
            ' Alternating rows get a light grey so the grid appears striped; normal rows keep the
            ' default background.
            even.BackColor = Color.FromArgb(240, 240, 240)
            even.FormatProvider = _provider
            '
            Dim _ColumnsHeadersDefaultCellStyle As New DataGridViewCellStyle()
            _ColumnsHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            _ColumnsHeadersDefaultCellStyle.BackColor = SystemColors.Control
            _ColumnsHeadersDefaultCellStyle.Font = New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            _ColumnsHeadersDefaultCellStyle.ForeColor = Color.Blue
            _ColumnsHeadersDefaultCellStyle.FormatProvider = _provider
            _ColumnsHeadersDefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            _ColumnsHeadersDefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            _ColumnsHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            '
            Dim _DataGridRowsDefaultCellStyle As New DataGridViewCellStyle()
            _DataGridRowsDefaultCellStyle.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            _DataGridRowsDefaultCellStyle.ForeColor = Color.DimGray
            _DataGridRowsDefaultCellStyle.FormatProvider = _provider
            _DataGridRowsDefaultCellStyle.SelectionBackColor = Color.FromArgb(192, 192, 255)
            _DataGridRowsDefaultCellStyle.SelectionForeColor = Color.DimGray
            ' Null cells show as empty text.
            _DataGridRowsDefaultCellStyle.NullValue = ""
            '
            c.AllowUserToAddRows = False
            c.AllowUserToDeleteRows = False
            c.AllowUserToResizeColumns = False
            c.AllowUserToResizeRows = False
            c.AlternatingRowsDefaultCellStyle = even
            c.BackgroundColor = Color.White
            c.BorderColor = Color.GhostWhite
            c.BorderStyle = BorderStyle.Fixed3D
            c.CellBorderStyle = DataGridViewCellBorderStyle.None
            c.ColumnHeadersDefaultCellStyle = _ColumnsHeadersDefaultCellStyle
            ' EnableResizing lets the header height change, starting from 26.
            c.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            c.ColumnHeadersHeight = 26
            ' Row headers are hidden, so the width of 50 matters only if they are shown later.
            c.RowHeadersVisible = False
            c.RowHeadersWidth = 50
            c.RowsDefaultCellStyle = _DataGridRowsDefaultCellStyle
            c.ScrollBars = ScrollBars.Vertical
        End If
    End Sub

    ''' <summary>
    ''' Clearing the text leaves only the centred icon visible on the button.
    ''' </summary>
    Private Shared Sub FormatacaoComum(c As Button)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Text = ""
        c.BackColor = Color.WhiteSmoke
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderColor = Color.Gray
    End Sub

End Class
