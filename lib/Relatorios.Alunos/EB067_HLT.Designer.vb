Partial Class EB067_HLT
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtLabelMediadorDiretorTurma = New Telerik.Reporting.TextBox()
        Me.picLogoEscolaEsquerda = New Telerik.Reporting.PictureBox()
        Me.picLogoEscolaCentro = New Telerik.Reporting.PictureBox()
        Me.picLogoEscolaDireita = New Telerik.Reporting.PictureBox()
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
        'txtLabelMediadorDiretorTurma
        '
        Me.txtLabelMediadorDiretorTurma.Name = "txtLabelMediadorDiretorTurma"
        '
        'picLogoEscolaEsquerda
        '
        Me.picLogoEscolaEsquerda.Name = "picLogoEscolaEsquerda"
        '
        'picLogoEscolaCentro
        '
        Me.picLogoEscolaCentro.Name = "picLogoEscolaCentro"
        '
        'picLogoEscolaDireita
        '
        Me.picLogoEscolaDireita.Name = "picLogoEscolaDireita"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtLabelMediadorDiretorTurma, Me.picLogoEscolaEsquerda, Me.picLogoEscolaCentro, Me.picLogoEscolaDireita})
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
        'EB067_HLT
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB067_HLT"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtLabelMediadorDiretorTurma As Telerik.Reporting.TextBox
    Friend WithEvents picLogoEscolaEsquerda As Telerik.Reporting.PictureBox
    Friend WithEvents picLogoEscolaCentro As Telerik.Reporting.PictureBox
    Friend WithEvents picLogoEscolaDireita As Telerik.Reporting.PictureBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtEnsino As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoEscolar As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtDiretorTurma As Telerik.Reporting.TextBox
End Class
