Partial Class EB230
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtTipoDocumento = New Telerik.Reporting.TextBox()
        Me.txtNumeroDocumento = New Telerik.Reporting.TextBox()
        Me.txtOrgaoGestao = New Telerik.Reporting.TextBox()
        Me.txtNomeOrgaoGestao = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtIDRelatorio
        '
        Me.txtIDRelatorio.Name = "txtIDRelatorio"
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.Name = "txtNomeAluno"
        '
        'txtTipoDocumento
        '
        Me.txtTipoDocumento.Name = "txtTipoDocumento"
        '
        'txtNumeroDocumento
        '
        Me.txtNumeroDocumento.Name = "txtNumeroDocumento"
        '
        'txtOrgaoGestao
        '
        Me.txtOrgaoGestao.Name = "txtOrgaoGestao"
        '
        'txtNomeOrgaoGestao
        '
        Me.txtNomeOrgaoGestao.Name = "txtNomeOrgaoGestao"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtNomeAluno, Me.txtTipoDocumento, Me.txtNumeroDocumento, Me.txtOrgaoGestao, Me.txtNomeOrgaoGestao})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'EB230
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1})
        Me.Name = "EB230"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTipoDocumento As Telerik.Reporting.TextBox
    Friend WithEvents txtNumeroDocumento As Telerik.Reporting.TextBox
    Friend WithEvents txtOrgaoGestao As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeOrgaoGestao As Telerik.Reporting.TextBox
End Class
