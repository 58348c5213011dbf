Partial Class EB174
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
        Me.txtDia = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtHora = New Telerik.Reporting.TextBox()
        Me.txtEscola = New Telerik.Reporting.TextBox()
        Me.txtAno = New Telerik.Reporting.TextBox()
        Me.txtTurma = New Telerik.Reporting.TextBox()
        Me.txtDisciplina = New Telerik.Reporting.TextBox()
        Me.txtDocente = New Telerik.Reporting.TextBox()
        Me.txtPavSala = New Telerik.Reporting.TextBox()
        Me.txtFuncionario = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtIDRelatorio
        '
        Me.txtIDRelatorio.Name = "txtIDRelatorio"
        '
        'txtDia
        '
        Me.txtDia.Name = "txtDia"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtDia})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'txtHora
        '
        Me.txtHora.Name = "txtHora"
        Me.txtHora.Value = "= Fields.Hora"
        '
        'txtEscola
        '
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.Value = "= Fields.Escola"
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
        'txtDisciplina
        '
        Me.txtDisciplina.Name = "txtDisciplina"
        Me.txtDisciplina.Value = "= Fields.Disciplina"
        '
        'txtDocente
        '
        Me.txtDocente.Name = "txtDocente"
        Me.txtDocente.Value = "= Fields.Docente"
        '
        'txtPavSala
        '
        Me.txtPavSala.Name = "txtPavSala"
        Me.txtPavSala.Value = "= Fields.PavSala"
        '
        'txtFuncionario
        '
        Me.txtFuncionario.Name = "txtFuncionario"
        Me.txtFuncionario.Value = "= Fields.Funcionario"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtHora, Me.txtEscola, Me.txtAno, Me.txtTurma, Me.txtDisciplina, Me.txtDocente, Me.txtPavSala, Me.txtFuncionario})
        Me.detail.Name = "detail"
        '
        'EB174
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
        Me.Name = "EB174"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
    Friend WithEvents txtDia As Telerik.Reporting.TextBox
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtHora As Telerik.Reporting.TextBox
    Friend WithEvents txtEscola As Telerik.Reporting.TextBox
    Friend WithEvents txtAno As Telerik.Reporting.TextBox
    Friend WithEvents txtTurma As Telerik.Reporting.TextBox
    Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
    Friend WithEvents txtDocente As Telerik.Reporting.TextBox
    Friend WithEvents txtPavSala As Telerik.Reporting.TextBox
    Friend WithEvents txtFuncionario As Telerik.Reporting.TextBox
End Class
