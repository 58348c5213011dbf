Partial Class CS18
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtData = New Telerik.Reporting.TextBox()
        Me.txtSala = New Telerik.Reporting.TextBox()
        Me.txtReuniaoSolicitada = New Telerik.Reporting.TextBox()
        Me.txtObservacao = New Telerik.Reporting.TextBox()
        Me.txtObservacaoDT = New Telerik.Reporting.TextBox()
        Me.picQRCode = New Telerik.Reporting.PictureBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtIDRelatorio
        '
        Me.txtIDRelatorio.Name = "txtIDRelatorio"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtData
        '
        Me.txtData.Name = "txtData"
        '
        'txtSala
        '
        Me.txtSala.Name = "txtSala"
        '
        'txtReuniaoSolicitada
        '
        Me.txtReuniaoSolicitada.Name = "txtReuniaoSolicitada"
        '
        'txtObservacao
        '
        Me.txtObservacao.Name = "txtObservacao"
        '
        'txtObservacaoDT
        '
        Me.txtObservacaoDT.Name = "txtObservacaoDT"
        '
        'picQRCode
        '
        Me.picQRCode.Name = "picQRCode"
        Me.picQRCode.Sizing = Telerik.Reporting.Drawing.ImageSizeMode.ScaleProportional
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtData, Me.txtSala, Me.txtReuniaoSolicitada, Me.txtObservacao, Me.txtObservacaoDT, Me.picQRCode})
        Me.detail.Name = "detail"
        '
        'CS18
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "CS18"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtData As Telerik.Reporting.TextBox
    Friend WithEvents txtSala As Telerik.Reporting.TextBox
    Friend WithEvents txtReuniaoSolicitada As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacao As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacaoDT As Telerik.Reporting.TextBox
    Friend WithEvents picQRCode As Telerik.Reporting.PictureBox
End Class
