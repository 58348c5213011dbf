Partial Class P51
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtNomeCurso = New Telerik.Reporting.TextBox()
        Me.txtAnoInicioFim = New Telerik.Reporting.TextBox()
        Me.txtTurma = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivoCorrente = New Telerik.Reporting.TextBox()
        Me.txtPeriodo = New Telerik.Reporting.TextBox()
        Me.txtNomeMod = New Telerik.Reporting.TextBox()
        Me.txtDiretorTurma = New Telerik.Reporting.TextBox()
        Me.txtTituloDT = New Telerik.Reporting.TextBox()
        Me.txtEncEducacao = New Telerik.Reporting.TextBox()
        Me.txtMorada = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal = New Telerik.Reporting.TextBox()
        Me.txtObservacoes = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtNomeCurso
        '
        Me.txtNomeCurso.Name = "txtNomeCurso"
        '
        'txtAnoInicioFim
        '
        Me.txtAnoInicioFim.Name = "txtAnoInicioFim"
        '
        'txtTurma
        '
        Me.txtTurma.Name = "txtTurma"
        '
        'txtAnoLetivoCorrente
        '
        Me.txtAnoLetivoCorrente.Name = "txtAnoLetivoCorrente"
        '
        'txtPeriodo
        '
        Me.txtPeriodo.Name = "txtPeriodo"
        '
        'txtNomeMod
        '
        Me.txtNomeMod.Name = "txtNomeMod"
        '
        'txtDiretorTurma
        '
        Me.txtDiretorTurma.Name = "txtDiretorTurma"
        '
        'txtTituloDT
        '
        Me.txtTituloDT.Name = "txtTituloDT"
        '
        'txtEncEducacao
        '
        Me.txtEncEducacao.Name = "txtEncEducacao"
        '
        'txtMorada
        '
        Me.txtMorada.Name = "txtMorada"
        '
        'txtCodigoPostal
        '
        Me.txtCodigoPostal.Name = "txtCodigoPostal"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.Name = "txtObservacoes"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNomeCurso, Me.txtAnoInicioFim, Me.txtTurma, Me.txtAnoLetivoCorrente, Me.txtPeriodo, Me.txtNomeMod, Me.txtDiretorTurma, Me.txtTituloDT, Me.txtEncEducacao, Me.txtMorada, Me.txtCodigoPostal, Me.txtObservacoes})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'P51
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1})
        Me.Name = "P51"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtNomeCurso As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoInicioFim As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivoCorrente As Telerik.Reporting.TextBox
    Friend WithEvents txtPeriodo As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeMod As Telerik.Reporting.TextBox
    Friend WithEvents txtDiretorTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloDT As Telerik.Reporting.TextBox
    Friend WithEvents txtEncEducacao As Telerik.Reporting.TextBox
    Friend WithEvents txtMorada As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacoes As Telerik.Reporting.TextBox
End Class
