Partial Class EB178
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtNomeTurma = New Telerik.Reporting.TextBox()
        Me.txtUnidade = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtDisciplina = New Telerik.Reporting.TextBox()
        Me.txtDocente = New Telerik.Reporting.TextBox()
        Me.txtDataInicio = New Telerik.Reporting.TextBox()
        Me.txtDataFim = New Telerik.Reporting.TextBox()
        Me.txtTemposCurriculares = New Telerik.Reporting.TextBox()
        Me.txtTemposDados = New Telerik.Reporting.TextBox()
        Me.txtTemposFalta = New Telerik.Reporting.TextBox()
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
        'txtUnidade
        '
        Me.txtUnidade.Name = "txtUnidade"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtNomeTurma, Me.txtUnidade})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtDisciplina
        '
        Me.txtDisciplina.Name = "txtDisciplina"
        Me.txtDisciplina.Value = "= Fields.Disciplina"
        '
        'txtDocente
        '
        Me.txtDocente.Name = "txtDocente"
        Me.txtDocente.Value = "= Fields.Docente"
        '
        'txtDataInicio
        '
        Me.txtDataInicio.Name = "txtDataInicio"
        Me.txtDataInicio.Value = "= Fields.DataInicio"
        '
        'txtDataFim
        '
        Me.txtDataFim.Name = "txtDataFim"
        Me.txtDataFim.Value = "= Fields.DataFim"
        '
        'txtTemposCurriculares
        '
        Me.txtTemposCurriculares.Name = "txtTemposCurriculares"
        Me.txtTemposCurriculares.Value = "= Fields.TemposCurriculares"
        '
        'txtTemposDados
        '
        Me.txtTemposDados.Name = "txtTemposDados"
        Me.txtTemposDados.Value = "= Fields.TemposDados"
        '
        'txtTemposFalta
        '
        Me.txtTemposFalta.Name = "txtTemposFalta"
        Me.txtTemposFalta.Value = "= Fields.TemposFalta"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtDisciplina, Me.txtDocente, Me.txtDataInicio, Me.txtDataFim, Me.txtTemposCurriculares, Me.txtTemposDados, Me.txtTemposFalta})
        Me.detail.Name = "detail"
        '
        'EB178
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB178"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtUnidade As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
    Friend WithEvents txtDocente As Telerik.Reporting.TextBox
    Friend WithEvents txtDataInicio As Telerik.Reporting.TextBox
    Friend WithEvents txtDataFim As Telerik.Reporting.TextBox
    Friend WithEvents txtTemposCurriculares As Telerik.Reporting.TextBox
    Friend WithEvents txtTemposDados As Telerik.Reporting.TextBox
    Friend WithEvents txtTemposFalta As Telerik.Reporting.TextBox
End Class
