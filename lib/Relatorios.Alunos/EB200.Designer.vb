Partial Class EB200
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtData = New Telerik.Reporting.TextBox()
        Me.txtIdRelatorio = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtNumProcesso = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtTurma = New Telerik.Reporting.TextBox()
        Me.txtIdAno = New Telerik.Reporting.TextBox()
        Me.txtDescricaoVacina = New Telerik.Reporting.TextBox()
        Me.txtUltimaDose = New Telerik.Reporting.TextBox()
        Me.txtProximaDose = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAnoLetivo
        '
        Me.txtAnoLetivo.Name = "txtAnoLetivo"
        '
        'txtData
        '
        Me.txtData.Name = "txtData"
        '
        'txtIdRelatorio
        '
        Me.txtIdRelatorio.Name = "txtIdRelatorio"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAnoLetivo, Me.txtData, Me.txtIdRelatorio})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtNumProcesso
        '
        Me.txtNumProcesso.Name = "txtNumProcesso"
        Me.txtNumProcesso.Value = "= Fields.NumProcesso"
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.Name = "txtNomeAluno"
        Me.txtNomeAluno.Value = "= Fields.NomeAluno"
        '
        'txtTurma
        '
        Me.txtTurma.Name = "txtTurma"
        Me.txtTurma.Value = "= Fields.Turma"
        '
        'txtIdAno
        '
        Me.txtIdAno.Name = "txtIdAno"
        Me.txtIdAno.Value = "= Fields.IdAno"
        '
        'txtDescricaoVacina
        '
        Me.txtDescricaoVacina.Name = "txtDescricaoVacina"
        Me.txtDescricaoVacina.Value = "= Fields.DescricaoVacina"
        '
        'txtUltimaDose
        '
        Me.txtUltimaDose.Name = "txtUltimaDose"
        Me.txtUltimaDose.Value = "= Fields.UltimaDose"
        '
        'txtProximaDose
        '
        Me.txtProximaDose.Name = "txtProximaDose"
        Me.txtProximaDose.Value = "= Fields.ProximaDose"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNumProcesso, Me.txtNomeAluno, Me.txtTurma, Me.txtIdAno, Me.txtDescricaoVacina, Me.txtUltimaDose, Me.txtProximaDose})
        Me.detail.Name = "detail"
        '
        'EB200
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB200"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtData As Telerik.Reporting.TextBox
    Friend WithEvents txtIdRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtIdAno As Telerik.Reporting.TextBox
    Friend WithEvents txtDescricaoVacina As Telerik.Reporting.TextBox
    Friend WithEvents txtUltimaDose As Telerik.Reporting.TextBox
    Friend WithEvents txtProximaDose As Telerik.Reporting.TextBox
End Class
