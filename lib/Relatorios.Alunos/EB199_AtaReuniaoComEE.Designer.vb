Namespace EB199_AtaReuniaoComEE
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtDiaDoMes = New Telerik.Reporting.TextBox()
            Me.txtMes = New Telerik.Reporting.TextBox()
            Me.txtAno = New Telerik.Reporting.TextBox()
            Me.txtHoraActa = New Telerik.Reporting.TextBox()
            Me.txtDiretorTurma = New Telerik.Reporting.TextBox()
            Me.txtCargoDireccao = New Telerik.Reporting.TextBox()
            Me.txtDataImpressao = New Telerik.Reporting.TextBox()
            Me.picImagemRodape = New Telerik.Reporting.PictureBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtNAta = New Telerik.Reporting.TextBox()
            Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
            Me.txtPeriodo = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtNomeCurso = New Telerik.Reporting.TextBox()
            Me.txtAssuntosDeliberadosTratados = New Telerik.Reporting.TextBox()
            Me.txtAnexos = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtDiaDoMes
            '
            Me.txtDiaDoMes.Name = "txtDiaDoMes"
            '
            'txtMes
            '
            Me.txtMes.Name = "txtMes"
            '
            'txtAno
            '
            Me.txtAno.Name = "txtAno"
            '
            'txtHoraActa
            '
            Me.txtHoraActa.Name = "txtHoraActa"
            '
            'txtDiretorTurma
            '
            Me.txtDiretorTurma.Name = "txtDiretorTurma"
            '
            'txtCargoDireccao
            '
            Me.txtCargoDireccao.Name = "txtCargoDireccao"
            '
            'txtDataImpressao
            '
            Me.txtDataImpressao.Name = "txtDataImpressao"
            '
            'picImagemRodape
            '
            Me.picImagemRodape.Name = "picImagemRodape"
            '
            'pageHeaderSection1
            '
            Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtDiaDoMes, Me.txtMes, Me.txtAno, Me.txtHoraActa, Me.txtDiretorTurma, Me.txtCargoDireccao, Me.txtDataImpressao, Me.picImagemRodape})
            Me.pageHeaderSection1.Name = "pageHeaderSection1"
            '
            'txtNAta
            '
            Me.txtNAta.Name = "txtNAta"
            Me.txtNAta.Value = "= Fields.NAta"
            '
            'txtAnoLetivo
            '
            Me.txtAnoLetivo.Name = "txtAnoLetivo"
            Me.txtAnoLetivo.Value = "= Fields.AnoLetivo"
            '
            'txtPeriodo
            '
            Me.txtPeriodo.Name = "txtPeriodo"
            Me.txtPeriodo.Value = "= Fields.Periodo"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtNomeCurso
            '
            Me.txtNomeCurso.Name = "txtNomeCurso"
            Me.txtNomeCurso.Value = "= Fields.NomeCurso"
            '
            'txtAssuntosDeliberadosTratados
            '
            Me.txtAssuntosDeliberadosTratados.Name = "txtAssuntosDeliberadosTratados"
            Me.txtAssuntosDeliberadosTratados.Value = "= Fields.AssuntosDeliberadosTratados"
            '
            'txtAnexos
            '
            Me.txtAnexos.Name = "txtAnexos"
            Me.txtAnexos.Value = "= Fields.Anexos"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtNAta, Me.txtAnoLetivo, Me.txtPeriodo, Me.txtTurma, Me.txtNomeCurso, Me.txtAssuntosDeliberadosTratados, Me.txtAnexos})
            Me.detail.Name = "detail"
            '
            'Relatorio
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
            Me.Name = "Relatorio"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
        Friend WithEvents txtDiaDoMes As Telerik.Reporting.TextBox
        Friend WithEvents txtMes As Telerik.Reporting.TextBox
        Friend WithEvents txtAno As Telerik.Reporting.TextBox
        Friend WithEvents txtHoraActa As Telerik.Reporting.TextBox
        Friend WithEvents txtDiretorTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtCargoDireccao As Telerik.Reporting.TextBox
        Friend WithEvents txtDataImpressao As Telerik.Reporting.TextBox
        Friend WithEvents picImagemRodape As Telerik.Reporting.PictureBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtNAta As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
        Friend WithEvents txtPeriodo As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtNomeCurso As Telerik.Reporting.TextBox
        Friend WithEvents txtAssuntosDeliberadosTratados As Telerik.Reporting.TextBox
        Friend WithEvents txtAnexos As Telerik.Reporting.TextBox
    End Class
End Namespace
