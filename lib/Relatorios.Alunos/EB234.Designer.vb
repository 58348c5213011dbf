Partial Class EB234
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtCicloEnsino = New Telerik.Reporting.TextBox()
        Me.txtAno = New Telerik.Reporting.TextBox()
        Me.txtTurma = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
        Me.txtPeriodo = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtNumeroAluno = New Telerik.Reporting.TextBox()
        Me.picFotoAluno = New Telerik.Reporting.PictureBox()
        Me.txtObservacoesGlobais = New Telerik.Reporting.TextBox()
        Me.txtMedidasApoio = New Telerik.Reporting.TextBox()
        Me.txtTransita = New Telerik.Reporting.TextBox()
        Me.txtAlineas = New Telerik.Reporting.TextBox()
        Me.txtTituloDocente = New Telerik.Reporting.TextBox()
        Me.txtNomeDocente = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtIDRelatorio
        '
        Me.txtIDRelatorio.Name = "txtIDRelatorio"
        '
        'txtCicloEnsino
        '
        Me.txtCicloEnsino.Name = "txtCicloEnsino"
        '
        'txtAno
        '
        Me.txtAno.Name = "txtAno"
        '
        'txtTurma
        '
        Me.txtTurma.Name = "txtTurma"
        '
        'txtAnoLetivo
        '
        Me.txtAnoLetivo.Name = "txtAnoLetivo"
        '
        'txtPeriodo
        '
        Me.txtPeriodo.Name = "txtPeriodo"
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.Name = "txtNomeAluno"
        '
        'txtNumeroAluno
        '
        Me.txtNumeroAluno.Name = "txtNumeroAluno"
        '
        'picFotoAluno
        '
        Me.picFotoAluno.Name = "picFotoAluno"
        '
        'txtObservacoesGlobais
        '
        Me.txtObservacoesGlobais.Name = "txtObservacoesGlobais"
        '
        'txtMedidasApoio
        '
        Me.txtMedidasApoio.Name = "txtMedidasApoio"
        '
        'txtTransita
        '
        Me.txtTransita.Name = "txtTransita"
        '
        'txtAlineas
        '
        Me.txtAlineas.Name = "txtAlineas"
        '
        'txtTituloDocente
        '
        Me.txtTituloDocente.Name = "txtTituloDocente"
        '
        'txtNomeDocente
        '
        Me.txtNomeDocente.Name = "txtNomeDocente"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtCicloEnsino, Me.txtAno, Me.txtTurma, Me.txtAnoLetivo, Me.txtPeriodo, Me.txtNomeAluno, Me.txtNumeroAluno, Me.picFotoAluno, Me.txtObservacoesGlobais, Me.txtMedidasApoio, Me.txtTransita, Me.txtAlineas, Me.txtTituloDocente, Me.txtNomeDocente})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'EB234
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1})
        Me.Name = "EB234"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtCicloEnsino As Telerik.Reporting.TextBox
    Friend WithEvents txtAno As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
    Friend WithEvents txtPeriodo As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNumeroAluno As Telerik.Reporting.TextBox
    Friend WithEvents picFotoAluno As Telerik.Reporting.PictureBox
    Friend WithEvents txtObservacoesGlobais As Telerik.Reporting.TextBox
    Friend WithEvents txtMedidasApoio As Telerik.Reporting.TextBox
    Friend WithEvents txtTransita As Telerik.Reporting.TextBox
    Friend WithEvents txtAlineas As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloDocente As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeDocente As Telerik.Reporting.TextBox
End Class
