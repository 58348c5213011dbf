Namespace EB067_HLT_PR
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtEnsino = New Telerik.Reporting.TextBox()
            Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
            Me.txtAnoEscolar = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtDiretorTurma = New Telerik.Reporting.TextBox()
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
            'txtEnsino
            '
            Me.txtEnsino.Name = "txtEnsino"
            Me.txtEnsino.Value = "= Fields.Ensino"
            '
            'txtAnoLetivo
            '
            Me.txtAnoLetivo.Name = "txtAnoLetivo"
            Me.txtAnoLetivo.Value = "= Fields.AnoLetivo"
            '
            'txtAnoEscolar
            '
            Me.txtAnoEscolar.Name = "txtAnoEscolar"
            Me.txtAnoEscolar.Value = "= Fields.AnoEscolar"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtDiretorTurma
            '
            Me.txtDiretorTurma.Name = "txtDiretorTurma"
            Me.txtDiretorTurma.Value = "= Fields.DiretorTurma"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtEnsino, Me.txtAnoLetivo, Me.txtAnoEscolar, Me.txtTurma, Me.txtDiretorTurma})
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
        Friend WithEvents txtEnsino As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoEscolar As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtDiretorTurma As Telerik.Reporting.TextBox
    End Class
End Namespace
