Namespace EB196
    Partial Class RelatorioEB196
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtNomeProfessor = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtNomeActividade = New Telerik.Reporting.TextBox()
            Me.txtInicio = New Telerik.Reporting.TextBox()
            Me.txtTermo = New Telerik.Reporting.TextBox()
            Me.txtNumProcesso = New Telerik.Reporting.TextBox()
            Me.txtNomeAluno = New Telerik.Reporting.TextBox()
            Me.txtAno = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtTDados = New Telerik.Reporting.TextBox()
            Me.txtTFaltas = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtNomeProfessor
            '
            Me.txtNomeProfessor.Name = "txtNomeProfessor"
            '
            'pageHeaderSection1
            '
            Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNomeProfessor})
            Me.pageHeaderSection1.Name = "pageHeaderSection1"
            '
            'txtNomeActividade
            '
            Me.txtNomeActividade.Name = "txtNomeActividade"
            Me.txtNomeActividade.Value = "= Fields.NomeActividade"
            '
            'txtInicio
            '
            Me.txtInicio.Name = "txtInicio"
            Me.txtInicio.Value = "= Fields.Inicio"
            '
            'txtTermo
            '
            Me.txtTermo.Name = "txtTermo"
            Me.txtTermo.Value = "= Fields.Termo"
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
            'txtAno
            '
            Me.txtAno.Name = "txtAno"
            Me.txtAno.Value = "= Fields.Ano"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtTDados
            '
            Me.txtTDados.Name = "txtTDados"
            Me.txtTDados.Value = "= Fields.TDados"
            '
            'txtTFaltas
            '
            Me.txtTFaltas.Name = "txtTFaltas"
            Me.txtTFaltas.Value = "= Fields.TFaltas"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNomeActividade, Me.txtInicio, Me.txtTermo, Me.txtNumProcesso, Me.txtNomeAluno, Me.txtAno, Me.txtTurma, Me.txtTDados, Me.txtTFaltas})
            Me.detail.Name = "detail"
            '
            'RelatorioEB196
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
            Me.Name = "RelatorioEB196"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
        Friend WithEvents txtNomeProfessor As Telerik.Reporting.TextBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtNomeActividade As Telerik.Reporting.TextBox
        Friend WithEvents txtInicio As Telerik.Reporting.TextBox
        Friend WithEvents txtTermo As Telerik.Reporting.TextBox
        Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
        Friend WithEvents txtAno As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtTDados As Telerik.Reporting.TextBox
        Friend WithEvents txtTFaltas As Telerik.Reporting.TextBox
    End Class
End Namespace
