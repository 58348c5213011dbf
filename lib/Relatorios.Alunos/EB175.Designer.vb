Partial Class EB175
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtNomeTurma = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtDisciplina = New Telerik.Reporting.TextBox()
        Me.txtDescricao = New Telerik.Reporting.TextBox()
        Me.txtModulo1 = New Telerik.Reporting.TextBox()
        Me.txtModulo2 = New Telerik.Reporting.TextBox()
        Me.txtModulo3 = New Telerik.Reporting.TextBox()
        Me.txtModulo4 = New Telerik.Reporting.TextBox()
        Me.txtModulo5 = New Telerik.Reporting.TextBox()
        Me.txtModulo6 = New Telerik.Reporting.TextBox()
        Me.txtModulo7 = New Telerik.Reporting.TextBox()
        Me.txtModulo8 = New Telerik.Reporting.TextBox()
        Me.txtModulo9 = New Telerik.Reporting.TextBox()
        Me.txtModulo10 = New Telerik.Reporting.TextBox()
        Me.txtModulo11 = New Telerik.Reporting.TextBox()
        Me.txtModulo12 = New Telerik.Reporting.TextBox()
        Me.txtTotalHoras = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtIDRelatorio
        '
        Me.txtIDRelatorio.Name = "txtIDRelatorio"
        '
        'txtAnoLetivo
        '
        Me.txtAnoLetivo.Name = "txtAnoLetivo"
        '
        'txtNomeTurma
        '
        Me.txtNomeTurma.Name = "txtNomeTurma"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtNomeTurma})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtDisciplina
        '
        Me.txtDisciplina.Name = "txtDisciplina"
        Me.txtDisciplina.Value = "= Fields.Disciplina"
        '
        'txtDescricao
        '
        Me.txtDescricao.Name = "txtDescricao"
        Me.txtDescricao.Value = "= Fields.Descricao"
        '
        'txtModulo1
        '
        Me.txtModulo1.Name = "txtModulo1"
        Me.txtModulo1.Value = "= Fields.Modulo1"
        '
        'txtModulo2
        '
        Me.txtModulo2.Name = "txtModulo2"
        Me.txtModulo2.Value = "= Fields.Modulo2"
        '
        'txtModulo3
        '
        Me.txtModulo3.Name = "txtModulo3"
        Me.txtModulo3.Value = "= Fields.Modulo3"
        '
        'txtModulo4
        '
        Me.txtModulo4.Name = "txtModulo4"
        Me.txtModulo4.Value = "= Fields.Modulo4"
        '
        'txtModulo5
        '
        Me.txtModulo5.Name = "txtModulo5"
        Me.txtModulo5.Value = "= Fields.Modulo5"
        '
        'txtModulo6
        '
        Me.txtModulo6.Name = "txtModulo6"
        Me.txtModulo6.Value = "= Fields.Modulo6"
        '
        'txtModulo7
        '
        Me.txtModulo7.Name = "txtModulo7"
        Me.txtModulo7.Value = "= Fields.Modulo7"
        '
        'txtModulo8
        '
        Me.txtModulo8.Name = "txtModulo8"
        Me.txtModulo8.Value = "= Fields.Modulo8"
        '
        'txtModulo9
        '
        Me.txtModulo9.Name = "txtModulo9"
        Me.txtModulo9.Value = "= Fields.Modulo9"
        '
        'txtModulo10
        '
        Me.txtModulo10.Name = "txtModulo10"
        Me.txtModulo10.Value = "= Fields.Modulo10"
        '
        'txtModulo11
        '
        Me.txtModulo11.Name = "txtModulo11"
        Me.txtModulo11.Value = "= Fields.Modulo11"
        '
        'txtModulo12
        '
        Me.txtModulo12.Name = "txtModulo12"
        Me.txtModulo12.Value = "= Fields.Modulo12"
        '
        'txtTotalHoras
        '
        Me.txtTotalHoras.Name = "txtTotalHoras"
        Me.txtTotalHoras.Value = "= Fields.TotalHoras"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtDisciplina, Me.txtDescricao, Me.txtModulo1, Me.txtModulo2, Me.txtModulo3, Me.txtModulo4, Me.txtModulo5, Me.txtModulo6, Me.txtModulo7, Me.txtModulo8, Me.txtModulo9, Me.txtModulo10, Me.txtModulo11, Me.txtModulo12, Me.txtTotalHoras})
        Me.detail.Name = "detail"
        '
        'EB175
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB175"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeTurma As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
    Friend WithEvents txtDescricao As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo1 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo2 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo3 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo4 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo5 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo6 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo7 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo8 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo9 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo10 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo11 As Telerik.Reporting.TextBox
    Friend WithEvents txtModulo12 As Telerik.Reporting.TextBox
    Friend WithEvents txtTotalHoras As Telerik.Reporting.TextBox
End Class
