Namespace EB113b
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtData = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtNumAluno = New Telerik.Reporting.TextBox()
            Me.txtNomeAluno = New Telerik.Reporting.TextBox()
            Me.txtDocente = New Telerik.Reporting.TextBox()
            Me.txtTextoComportamento = New Telerik.Reporting.TextBox()
            Me.txtGrau = New Telerik.Reporting.TextBox()
            Me.txtLegendaGraus = New Telerik.Reporting.TextBox()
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
            Me.txtData.Value = "= Fields.Data"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtNumAluno
            '
            Me.txtNumAluno.Name = "txtNumAluno"
            Me.txtNumAluno.Value = "= Fields.NumAluno"
            '
            'txtNomeAluno
            '
            Me.txtNomeAluno.Name = "txtNomeAluno"
            Me.txtNomeAluno.Value = "= Fields.NomeAluno"
            '
            'txtDocente
            '
            Me.txtDocente.Name = "txtDocente"
            Me.txtDocente.Value = "= Fields.Docente"
            '
            'txtTextoComportamento
            '
            Me.txtTextoComportamento.Name = "txtTextoComportamento"
            Me.txtTextoComportamento.Value = "= Fields.TextoComportamento"
            '
            'txtGrau
            '
            Me.txtGrau.Name = "txtGrau"
            Me.txtGrau.Value = "= Fields.Grau"
            '
            'txtLegendaGraus
            '
            Me.txtLegendaGraus.Name = "txtLegendaGraus"
            Me.txtLegendaGraus.Value = "= Fields.LegendaGraus"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtData, Me.txtTurma, Me.txtNumAluno, Me.txtNomeAluno, Me.txtDocente, Me.txtTextoComportamento, Me.txtGrau, Me.txtLegendaGraus})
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
        Friend WithEvents txtData As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtNumAluno As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
        Friend WithEvents txtDocente As Telerik.Reporting.TextBox
        Friend WithEvents txtTextoComportamento As Telerik.Reporting.TextBox
        Friend WithEvents txtGrau As Telerik.Reporting.TextBox
        Friend WithEvents txtLegendaGraus As Telerik.Reporting.TextBox
    End Class
End Namespace
