Partial Class EB231
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAnoLetivo
        '
        Me.txtAnoLetivo.Name = "txtAnoLetivo"
        Me.txtAnoLetivo.Value = "= Fields.AnoLetivo"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAnoLetivo})
        Me.detail.Name = "detail"
        '
        'EB231
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.Name = "EB231"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
End Class
