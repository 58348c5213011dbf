Namespace EB216
    Partial Class RelatorioEB216
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtMes = New Telerik.Reporting.TextBox()
            Me.txtNomeProfessor = New Telerik.Reporting.TextBox()
            Me.txtNomeAbrvProfessor = New Telerik.Reporting.TextBox()
            Me.txtDisciplina = New Telerik.Reporting.TextBox()
            Me.txtOrgaoGestao = New Telerik.Reporting.TextBox()
            Me.txtNomeOrgaoGestao = New Telerik.Reporting.TextBox()
            Me.txtTotalHoras = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtMes
            '
            Me.txtMes.Name = "txtMes"
            Me.txtMes.Value = "= Fields.Mes"
            '
            'txtNomeProfessor
            '
            Me.txtNomeProfessor.Name = "txtNomeProfessor"
            Me.txtNomeProfessor.Value = "= Fields.NomeProfessor"
            '
            'txtNomeAbrvProfessor
            '
            Me.txtNomeAbrvProfessor.Name = "txtNomeAbrvProfessor"
            Me.txtNomeAbrvProfessor.Value = "= Fields.NomeAbrvProfessor"
            '
            'txtDisciplina
            '
            Me.txtDisciplina.Name = "txtDisciplina"
            Me.txtDisciplina.Value = "= Fields.Disciplina"
            '
            'txtOrgaoGestao
            '
            Me.txtOrgaoGestao.Name = "txtOrgaoGestao"
            Me.txtOrgaoGestao.Value = "= Fields.OrgaoGestao"
            '
            'txtNomeOrgaoGestao
            '
            Me.txtNomeOrgaoGestao.Name = "txtNomeOrgaoGestao"
            Me.txtNomeOrgaoGestao.Value = "= Fields.NomeOrgaoGestao"
            '
            'txtTotalHoras
            '
            Me.txtTotalHoras.Name = "txtTotalHoras"
            Me.txtTotalHoras.Value = "= Fields.TotalHoras"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtMes, Me.txtNomeProfessor, Me.txtNomeAbrvProfessor, Me.txtDisciplina, Me.txtOrgaoGestao, Me.txtNomeOrgaoGestao, Me.txtTotalHoras})
            Me.detail.Name = "detail"
            '
            'RelatorioEB216
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
            Me.Name = "RelatorioEB216"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtMes As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeProfessor As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeAbrvProfessor As Telerik.Reporting.TextBox
        Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
        Friend WithEvents txtOrgaoGestao As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeOrgaoGestao As Telerik.Reporting.TextBox
        Friend WithEvents txtTotalHoras As Telerik.Reporting.TextBox
    End Class
End Namespace
