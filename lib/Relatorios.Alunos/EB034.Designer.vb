Partial Class EB034
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtNomeTurma = New Telerik.Reporting.TextBox()
        Me.picLogotipoFinanciamento = New Telerik.Reporting.PictureBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtData = New Telerik.Reporting.TextBox()
        Me.txtTempo = New Telerik.Reporting.TextBox()
        Me.txtDisciplina = New Telerik.Reporting.TextBox()
        Me.txtDocente = New Telerik.Reporting.TextBox()
        Me.txtNumSumario = New Telerik.Reporting.TextBox()
        Me.txtTextoSumario = New Telerik.Reporting.TextBox()
        Me.txtFaltasAlunos = New Telerik.Reporting.TextBox()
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
        'picLogotipoFinanciamento
        '
        Me.picLogotipoFinanciamento.Name = "picLogotipoFinanciamento"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtNomeTurma, Me.picLogotipoFinanciamento})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtData
        '
        Me.txtData.Name = "txtData"
        Me.txtData.Value = "= Fields.Data"
        '
        'txtTempo
        '
        Me.txtTempo.Name = "txtTempo"
        Me.txtTempo.Value = "= Fields.Tempo"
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
        'txtNumSumario
        '
        Me.txtNumSumario.Name = "txtNumSumario"
        Me.txtNumSumario.Value = "= Fields.NumSumario"
        '
        'txtTextoSumario
        '
        Me.txtTextoSumario.Name = "txtTextoSumario"
        Me.txtTextoSumario.Value = "= Fields.TextoSumario"
        '
        'txtFaltasAlunos
        '
        Me.txtFaltasAlunos.Name = "txtFaltasAlunos"
        Me.txtFaltasAlunos.Value = "= Fields.FaltasAlunos"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtData, Me.txtTempo, Me.txtDisciplina, Me.txtDocente, Me.txtNumSumario, Me.txtTextoSumario, Me.txtFaltasAlunos})
        Me.detail.Name = "detail"
        '
        'EB034
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB034"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeTurma As Telerik.Reporting.TextBox
    Friend WithEvents picLogotipoFinanciamento As Telerik.Reporting.PictureBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtData As Telerik.Reporting.TextBox
    Friend WithEvents txtTempo As Telerik.Reporting.TextBox
    Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
    Friend WithEvents txtDocente As Telerik.Reporting.TextBox
    Friend WithEvents txtNumSumario As Telerik.Reporting.TextBox
    Friend WithEvents txtTextoSumario As Telerik.Reporting.TextBox
    Friend WithEvents txtFaltasAlunos As Telerik.Reporting.TextBox
End Class
