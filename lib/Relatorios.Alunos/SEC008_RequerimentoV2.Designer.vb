Namespace SEC008_RequerimentoV2
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.txtPedidoConsulta = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtEscola = New Telerik.Reporting.TextBox()
            Me.txtLocal = New Telerik.Reporting.TextBox()
            Me.txtData = New Telerik.Reporting.TextBox()
            Me.txtCargoDireccao = New Telerik.Reporting.TextBox()
            Me.txtNomeEE = New Telerik.Reporting.TextBox()
            Me.txtTipoEE = New Telerik.Reporting.TextBox()
            Me.txtNomeAluno = New Telerik.Reporting.TextBox()
            Me.txtNProcesso = New Telerik.Reporting.TextBox()
            Me.txtDataNascimento = New Telerik.Reporting.TextBox()
            Me.txtNaturalidade = New Telerik.Reporting.TextBox()
            Me.txtFreguesia = New Telerik.Reporting.TextBox()
            Me.txtConcelho = New Telerik.Reporting.TextBox()
            Me.txtTipoDocID = New Telerik.Reporting.TextBox()
            Me.txtNumDocID = New Telerik.Reporting.TextBox()
            Me.txtAnoEscolarActual = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtRequerimento = New Telerik.Reporting.TextBox()
            Me.txtTextoMotivo = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtIDRelatorio
            '
            Me.txtIDRelatorio.Name = "txtIDRelatorio"
            '
            'txtPedidoConsulta
            '
            Me.txtPedidoConsulta.Name = "txtPedidoConsulta"
            '
            'pageHeaderSection1
            '
            Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtPedidoConsulta})
            Me.pageHeaderSection1.Name = "pageHeaderSection1"
            '
            'txtEscola
            '
            Me.txtEscola.Name = "txtEscola"
            Me.txtEscola.Value = "= Fields.Escola"
            '
            'txtLocal
            '
            Me.txtLocal.Name = "txtLocal"
            Me.txtLocal.Value = "= Fields.Local"
            '
            'txtData
            '
            Me.txtData.Name = "txtData"
            Me.txtData.Value = "= Fields.Data"
            '
            'txtCargoDireccao
            '
            Me.txtCargoDireccao.Name = "txtCargoDireccao"
            Me.txtCargoDireccao.Value = "= Fields.CargoDireccao"
            '
            'txtNomeEE
            '
            Me.txtNomeEE.Name = "txtNomeEE"
            Me.txtNomeEE.Value = "= Fields.NomeEE"
            '
            'txtTipoEE
            '
            Me.txtTipoEE.Name = "txtTipoEE"
            Me.txtTipoEE.Value = "= Fields.TipoEE"
            '
            'txtNomeAluno
            '
            Me.txtNomeAluno.Name = "txtNomeAluno"
            Me.txtNomeAluno.Value = "= Fields.NomeAluno"
            '
            'txtNProcesso
            '
            Me.txtNProcesso.Name = "txtNProcesso"
            Me.txtNProcesso.Value = "= Fields.NProcesso"
            '
            'txtDataNascimento
            '
            Me.txtDataNascimento.Name = "txtDataNascimento"
            Me.txtDataNascimento.Value = "= Fields.DataNascimento"
            '
            'txtNaturalidade
            '
            Me.txtNaturalidade.Name = "txtNaturalidade"
            Me.txtNaturalidade.Value = "= Fields.Naturalidade"
            '
            'txtFreguesia
            '
            Me.txtFreguesia.Name = "txtFreguesia"
            Me.txtFreguesia.Value = "= Fields.Freguesia"
            '
            'txtConcelho
            '
            Me.txtConcelho.Name = "txtConcelho"
            Me.txtConcelho.Value = "= Fields.Concelho"
            '
            'txtTipoDocID
            '
            Me.txtTipoDocID.Name = "txtTipoDocID"
            Me.txtTipoDocID.Value = "= Fields.TipoDocID"
            '
            'txtNumDocID
            '
            Me.txtNumDocID.Name = "txtNumDocID"
            Me.txtNumDocID.Value = "= Fields.NumDocID"
            '
            'txtAnoEscolarActual
            '
            Me.txtAnoEscolarActual.Name = "txtAnoEscolarActual"
            Me.txtAnoEscolarActual.Value = "= Fields.AnoEscolarActual"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtRequerimento
            '
            Me.txtRequerimento.Name = "txtRequerimento"
            Me.txtRequerimento.Value = "= Fields.Requerimento"
            '
            'txtTextoMotivo
            '
            Me.txtTextoMotivo.Name = "txtTextoMotivo"
            Me.txtTextoMotivo.Value = "= Fields.TextoMotivo"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtEscola, Me.txtLocal, Me.txtData, Me.txtCargoDireccao, Me.txtNomeEE, Me.txtTipoEE, Me.txtNomeAluno, Me.txtNProcesso, Me.txtDataNascimento, Me.txtNaturalidade, Me.txtFreguesia, Me.txtConcelho, Me.txtTipoDocID, Me.txtNumDocID, Me.txtAnoEscolarActual, Me.txtTurma, Me.txtRequerimento, Me.txtTextoMotivo})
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
        Friend WithEvents txtPedidoConsulta As Telerik.Reporting.TextBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtEscola As Telerik.Reporting.TextBox
        Friend WithEvents txtLocal As Telerik.Reporting.TextBox
        Friend WithEvents txtData As Telerik.Reporting.TextBox
        Friend WithEvents txtCargoDireccao As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeEE As Telerik.Reporting.TextBox
        Friend WithEvents txtTipoEE As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
        Friend WithEvents txtNProcesso As Telerik.Reporting.TextBox
        Friend WithEvents txtDataNascimento As Telerik.Reporting.TextBox
        Friend WithEvents txtNaturalidade As Telerik.Reporting.TextBox
        Friend WithEvents txtFreguesia As Telerik.Reporting.TextBox
        Friend WithEvents txtConcelho As Telerik.Reporting.TextBox
        Friend WithEvents txtTipoDocID As Telerik.Reporting.TextBox
        Friend WithEvents txtNumDocID As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoEscolarActual As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtRequerimento As Telerik.Reporting.TextBox
        Friend WithEvents txtTextoMotivo As Telerik.Reporting.TextBox
    End Class
End Namespace
