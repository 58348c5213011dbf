Namespace EB123
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
            Me.txtNomeTurma = New Telerik.Reporting.TextBox()
            Me.txtAluno = New Telerik.Reporting.TextBox()
            Me.txtDisciplina = New Telerik.Reporting.TextBox()
            Me.txtRelatorioDocente = New Telerik.Reporting.TextBox()
            Me.txtParecerDT = New Telerik.Reporting.TextBox()
            Me.txtParecerOrgaoGestao = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtIDRelatorio
            '
            Me.txtIDRelatorio.Name = "txtIDRelatorio"
            Me.txtIDRelatorio.Value = "= Fields.IDRelatorio"
            '
            'txtAnoLetivo
            '
            Me.txtAnoLetivo.Name = "txtAnoLetivo"
            Me.txtAnoLetivo.Value = "= Fields.AnoLetivo"
            '
            'txtNomeTurma
            '
            Me.txtNomeTurma.Name = "txtNomeTurma"
            Me.txtNomeTurma.Value = "= Fields.NomeTurma"
            '
            'txtAluno
            '
            Me.txtAluno.Name = "txtAluno"
            Me.txtAluno.Value = "= Fields.Aluno"
            '
            'txtDisciplina
            '
            Me.txtDisciplina.Name = "txtDisciplina"
            Me.txtDisciplina.Value = "= Fields.Disciplina"
            '
            'txtRelatorioDocente
            '
            Me.txtRelatorioDocente.Name = "txtRelatorioDocente"
            Me.txtRelatorioDocente.Value = "= Fields.RelatorioDocente"
            '
            'txtParecerDT
            '
            Me.txtParecerDT.Name = "txtParecerDT"
            Me.txtParecerDT.Value = "= Fields.ParecerDT"
            '
            'txtParecerOrgaoGestao
            '
            Me.txtParecerOrgaoGestao.Name = "txtParecerOrgaoGestao"
            Me.txtParecerOrgaoGestao.Value = "= Fields.ParecerOrgaoGestao"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtNomeTurma, Me.txtAluno, Me.txtDisciplina, Me.txtRelatorioDocente, Me.txtParecerDT, Me.txtParecerOrgaoGestao})
            Me.detail.Name = "detail"
            '
            'Relatorio
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
            Me.Name = "Relatorio"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtAluno As Telerik.Reporting.TextBox
        Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
        Friend WithEvents txtRelatorioDocente As Telerik.Reporting.TextBox
        Friend WithEvents txtParecerDT As Telerik.Reporting.TextBox
        Friend WithEvents txtParecerOrgaoGestao As Telerik.Reporting.TextBox
    End Class
End Namespace
