Partial Class FCT01
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtEscola = New Telerik.Reporting.TextBox()
        Me.txtCurso = New Telerik.Reporting.TextBox()
        Me.txtAnoEscolar = New Telerik.Reporting.TextBox()
        Me.txtTurma = New Telerik.Reporting.TextBox()
        Me.txtCargoOrgaoGestao = New Telerik.Reporting.TextBox()
        Me.txtCargoDiretorTurma = New Telerik.Reporting.TextBox()
        Me.txtNomeOrgaoGestao = New Telerik.Reporting.TextBox()
        Me.txtNomeDiretorTurma = New Telerik.Reporting.TextBox()
        Me.txtObservacoes = New Telerik.Reporting.TextBox()
        Me.picLogotipoFinanciamento = New Telerik.Reporting.PictureBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtNumAluno = New Telerik.Reporting.TextBox()
        Me.txtNome = New Telerik.Reporting.TextBox()
        Me.txtValores = New Telerik.Reporting.TextBox()
        Me.txtExtenso = New Telerik.Reporting.TextBox()
        Me.txtEntidade = New Telerik.Reporting.TextBox()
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
        'txtEscola
        '
        Me.txtEscola.Name = "txtEscola"
        '
        'txtCurso
        '
        Me.txtCurso.Name = "txtCurso"
        '
        'txtAnoEscolar
        '
        Me.txtAnoEscolar.Name = "txtAnoEscolar"
        '
        'txtTurma
        '
        Me.txtTurma.Name = "txtTurma"
        '
        'txtCargoOrgaoGestao
        '
        Me.txtCargoOrgaoGestao.Name = "txtCargoOrgaoGestao"
        '
        'txtCargoDiretorTurma
        '
        Me.txtCargoDiretorTurma.Name = "txtCargoDiretorTurma"
        '
        'txtNomeOrgaoGestao
        '
        Me.txtNomeOrgaoGestao.Name = "txtNomeOrgaoGestao"
        '
        'txtNomeDiretorTurma
        '
        Me.txtNomeDiretorTurma.Name = "txtNomeDiretorTurma"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.Name = "txtObservacoes"
        '
        'picLogotipoFinanciamento
        '
        Me.picLogotipoFinanciamento.Name = "picLogotipoFinanciamento"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtEscola, Me.txtCurso, Me.txtAnoEscolar, Me.txtTurma, Me.txtCargoOrgaoGestao, Me.txtCargoDiretorTurma, Me.txtNomeOrgaoGestao, Me.txtNomeDiretorTurma, Me.txtObservacoes, Me.picLogotipoFinanciamento})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtNumAluno
        '
        Me.txtNumAluno.Name = "txtNumAluno"
        Me.txtNumAluno.Value = "= Fields.NumAluno"
        '
        'txtNome
        '
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Value = "= Fields.Nome"
        '
        'txtValores
        '
        Me.txtValores.Name = "txtValores"
        Me.txtValores.Value = "= Fields.Valores"
        '
        'txtExtenso
        '
        Me.txtExtenso.Name = "txtExtenso"
        Me.txtExtenso.Value = "= Fields.Extenso"
        '
        'txtEntidade
        '
        Me.txtEntidade.Name = "txtEntidade"
        Me.txtEntidade.Value = "= Fields.Entidade"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNumAluno, Me.txtNome, Me.txtValores, Me.txtExtenso, Me.txtEntidade})
        Me.detail.Name = "detail"
        '
        'FCT01
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "FCT01"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtEscola As Telerik.Reporting.TextBox
    Friend WithEvents txtCurso As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoEscolar As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtCargoOrgaoGestao As Telerik.Reporting.TextBox
    Friend WithEvents txtCargoDiretorTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeOrgaoGestao As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeDiretorTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents picLogotipoFinanciamento As Telerik.Reporting.PictureBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtNumAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNome As Telerik.Reporting.TextBox
    Friend WithEvents txtValores As Telerik.Reporting.TextBox
    Friend WithEvents txtExtenso As Telerik.Reporting.TextBox
    Friend WithEvents txtEntidade As Telerik.Reporting.TextBox
End Class
