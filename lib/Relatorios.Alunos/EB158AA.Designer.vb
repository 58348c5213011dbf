Namespace EB158AA
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtMes_Ano = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtProfessor = New Telerik.Reporting.TextBox()
            Me.txtTpresenca = New Telerik.Reporting.TextBox()
            Me.txtT_FJ = New Telerik.Reporting.TextBox()
            Me.txtT_FI = New Telerik.Reporting.TextBox()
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
            'txtMes_Ano
            '
            Me.txtMes_Ano.Name = "txtMes_Ano"
            Me.txtMes_Ano.Value = "= Fields.Mes_Ano"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtProfessor
            '
            Me.txtProfessor.Name = "txtProfessor"
            Me.txtProfessor.Value = "= Fields.Professor"
            '
            'txtTpresenca
            '
            Me.txtTpresenca.Name = "txtTpresenca"
            Me.txtTpresenca.Value = "= Fields.Tpresenca"
            '
            'txtT_FJ
            '
            Me.txtT_FJ.Name = "txtT_FJ"
            Me.txtT_FJ.Value = "= Fields.T_FJ"
            '
            'txtT_FI
            '
            Me.txtT_FI.Name = "txtT_FI"
            Me.txtT_FI.Value = "= Fields.T_FI"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtMes_Ano, Me.txtTurma, Me.txtProfessor, Me.txtTpresenca, Me.txtT_FJ, Me.txtT_FI})
            Me.detail.Name = "detail"
            '
            'Relatorio
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
            Me.Name = "Relatorio"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
        Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtMes_Ano As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtProfessor As Telerik.Reporting.TextBox
        Friend WithEvents txtTpresenca As Telerik.Reporting.TextBox
        Friend WithEvents txtT_FJ As Telerik.Reporting.TextBox
        Friend WithEvents txtT_FI As Telerik.Reporting.TextBox
    End Class
End Namespace
