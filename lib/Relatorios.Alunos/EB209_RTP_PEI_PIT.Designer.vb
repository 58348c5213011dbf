Partial Class EB209_RTP_PEI_PIT
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtTipo = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtEscola = New Telerik.Reporting.TextBox()
        Me.txtNome = New Telerik.Reporting.TextBox()
        Me.txtDataDeNascimento = New Telerik.Reporting.TextBox()
        Me.txtIdade = New Telerik.Reporting.TextBox()
        Me.txtNivelEducacaoEnsino = New Telerik.Reporting.TextBox()
        Me.txtAnoEscolaridade = New Telerik.Reporting.TextBox()
        Me.txtNomeTurma = New Telerik.Reporting.TextBox()
        Me.txtNomeEE = New Telerik.Reporting.TextBox()
        Me.txtNomeCoordenadorIMP = New Telerik.Reporting.TextBox()
        Me.txtNomeEMAEI = New Telerik.Reporting.TextBox()
        Me.txtNomeDiretor = New Telerik.Reporting.TextBox()
        Me.txtNomePresidenteCP = New Telerik.Reporting.TextBox()
        Me.txtDataHomologacao = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtTipo
        '
        Me.txtTipo.Name = "txtTipo"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtTipo})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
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
        'txtEscola
        '
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.Value = "= Fields.Escola"
        '
        'txtNome
        '
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Value = "= Fields.Nome"
        '
        'txtDataDeNascimento
        '
        Me.txtDataDeNascimento.Name = "txtDataDeNascimento"
        Me.txtDataDeNascimento.Value = "= Fields.DataDeNascimento"
        '
        'txtIdade
        '
        Me.txtIdade.Name = "txtIdade"
        Me.txtIdade.Value = "= Fields.Idade"
        '
        'txtNivelEducacaoEnsino
        '
        Me.txtNivelEducacaoEnsino.Name = "txtNivelEducacaoEnsino"
        Me.txtNivelEducacaoEnsino.Value = "= Fields.NivelEducacaoEnsino"
        '
        'txtAnoEscolaridade
        '
        Me.txtAnoEscolaridade.Name = "txtAnoEscolaridade"
        Me.txtAnoEscolaridade.Value = "= Fields.AnoEscolaridade"
        '
        'txtNomeTurma
        '
        Me.txtNomeTurma.Name = "txtNomeTurma"
        Me.txtNomeTurma.Value = "= Fields.NomeTurma"
        '
        'txtNomeEE
        '
        Me.txtNomeEE.Name = "txtNomeEE"
        Me.txtNomeEE.Value = "= Fields.NomeEE"
        '
        'txtNomeCoordenadorIMP
        '
        Me.txtNomeCoordenadorIMP.Name = "txtNomeCoordenadorIMP"
        Me.txtNomeCoordenadorIMP.Value = "= Fields.NomeCoordenadorIMP"
        '
        'txtNomeEMAEI
        '
        Me.txtNomeEMAEI.Name = "txtNomeEMAEI"
        Me.txtNomeEMAEI.Value = "= Fields.NomeEMAEI"
        '
        'txtNomeDiretor
        '
        Me.txtNomeDiretor.Name = "txtNomeDiretor"
        Me.txtNomeDiretor.Value = "= Fields.NomeDiretor"
        '
        'txtNomePresidenteCP
        '
        Me.txtNomePresidenteCP.Name = "txtNomePresidenteCP"
        Me.txtNomePresidenteCP.Value = "= Fields.NomePresidenteCP"
        '
        'txtDataHomologacao
        '
        Me.txtDataHomologacao.Name = "txtDataHomologacao"
        Me.txtDataHomologacao.Value = "= Fields.DataHomologacao"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAnoLetivo, Me.txtEscola, Me.txtNome, Me.txtDataDeNascimento, Me.txtIdade, Me.txtNivelEducacaoEnsino, Me.txtAnoEscolaridade, Me.txtNomeTurma, Me.txtNomeEE, Me.txtNomeCoordenadorIMP, Me.txtNomeEMAEI, Me.txtNomeDiretor, Me.txtNomePresidenteCP, Me.txtDataHomologacao})
        Me.detail.Name = "detail"
        '
        'EB209_RTP_PEI_PIT
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB209_RTP_PEI_PIT"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtTipo As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtEscola As Telerik.Reporting.TextBox
    Friend WithEvents txtNome As Telerik.Reporting.TextBox
    Friend WithEvents txtDataDeNascimento As Telerik.Reporting.TextBox
    Friend WithEvents txtIdade As Telerik.Reporting.TextBox
    Friend WithEvents txtNivelEducacaoEnsino As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoEscolaridade As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeCoordenadorIMP As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEMAEI As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeDiretor As Telerik.Reporting.TextBox
    Friend WithEvents txtNomePresidenteCP As Telerik.Reporting.TextBox
    Friend WithEvents txtDataHomologacao As Telerik.Reporting.TextBox
End Class
