Namespace EB173_Ralnetra
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.txtNome = New Telerik.Reporting.TextBox()
            Me.txtProcesso = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtAnoTurma = New Telerik.Reporting.TextBox()
            Me.txtPeriodo = New Telerik.Reporting.TextBox()
            Me.txtAnoLetivo = New Telerik.Reporting.TextBox()
            Me.txtLegenda = New Telerik.Reporting.TextBox()
            Me.txtApreciacaoGlobal = New Telerik.Reporting.TextBox()
            Me.txtTextoApreciacaoGlobalNegativa = New Telerik.Reporting.TextBox()
            Me.txtTextoApreciacaoGlobalPositiva = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtDisciplina = New Telerik.Reporting.TextBox()
            Me.txtCompConhecimento = New Telerik.Reporting.TextBox()
            Me.txtMeTrabalhos = New Telerik.Reporting.TextBox()
            Me.txtAutResponsabilidade = New Telerik.Reporting.TextBox()
            Me.txtEmpenho = New Telerik.Reporting.TextBox()
            Me.txtComportamento = New Telerik.Reporting.TextBox()
            Me.txtClassificacao = New Telerik.Reporting.TextBox()
            Me.txtClassificacaoInternaFinal = New Telerik.Reporting.TextBox()
            Me.txtClassificacaoFinalDisciplina = New Telerik.Reporting.TextBox()
            Me.txtA_Previstas = New Telerik.Reporting.TextBox()
            Me.txtA_Dadas = New Telerik.Reporting.TextBox()
            Me.txtA_Assistidas = New Telerik.Reporting.TextBox()
            Me.txtF_Injustificadas = New Telerik.Reporting.TextBox()
            Me.txtF_Material = New Telerik.Reporting.TextBox()
            Me.txtF_TPC = New Telerik.Reporting.TextBox()
            Me.txtLimite_FI = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtIDRelatorio
            '
            Me.txtIDRelatorio.Name = "txtIDRelatorio"
            '
            'txtNome
            '
            Me.txtNome.Name = "txtNome"
            '
            'txtProcesso
            '
            Me.txtProcesso.Name = "txtProcesso"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            '
            'txtAnoTurma
            '
            Me.txtAnoTurma.Name = "txtAnoTurma"
            '
            'txtPeriodo
            '
            Me.txtPeriodo.Name = "txtPeriodo"
            '
            'txtAnoLetivo
            '
            Me.txtAnoLetivo.Name = "txtAnoLetivo"
            '
            'txtLegenda
            '
            Me.txtLegenda.Name = "txtLegenda"
            '
            'txtApreciacaoGlobal
            '
            Me.txtApreciacaoGlobal.Name = "txtApreciacaoGlobal"
            '
            'txtTextoApreciacaoGlobalNegativa
            '
            Me.txtTextoApreciacaoGlobalNegativa.Name = "txtTextoApreciacaoGlobalNegativa"
            '
            'txtTextoApreciacaoGlobalPositiva
            '
            Me.txtTextoApreciacaoGlobalPositiva.Name = "txtTextoApreciacaoGlobalPositiva"
            '
            'pageHeaderSection1
            '
            Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtNome, Me.txtProcesso, Me.txtTurma, Me.txtAnoTurma, Me.txtPeriodo, Me.txtAnoLetivo, Me.txtLegenda, Me.txtApreciacaoGlobal, Me.txtTextoApreciacaoGlobalNegativa, Me.txtTextoApreciacaoGlobalPositiva})
            Me.pageHeaderSection1.Name = "pageHeaderSection1"
            '
            'txtDisciplina
            '
            Me.txtDisciplina.Name = "txtDisciplina"
            Me.txtDisciplina.Value = "= Fields.Disciplina"
            '
            'txtCompConhecimento
            '
            Me.txtCompConhecimento.Name = "txtCompConhecimento"
            Me.txtCompConhecimento.Value = "= Fields.CompConhecimento"
            '
            'txtMeTrabalhos
            '
            Me.txtMeTrabalhos.Name = "txtMeTrabalhos"
            Me.txtMeTrabalhos.Value = "= Fields.MeTrabalhos"
            '
            'txtAutResponsabilidade
            '
            Me.txtAutResponsabilidade.Name = "txtAutResponsabilidade"
            Me.txtAutResponsabilidade.Value = "= Fields.AutResponsabilidade"
            '
            'txtEmpenho
            '
            Me.txtEmpenho.Name = "txtEmpenho"
            Me.txtEmpenho.Value = "= Fields.Empenho"
            '
            'txtComportamento
            '
            Me.txtComportamento.Name = "txtComportamento"
            Me.txtComportamento.Value = "= Fields.Comportamento"
            '
            'txtClassificacao
            '
            Me.txtClassificacao.Name = "txtClassificacao"
            Me.txtClassificacao.Value = "= Fields.Classificacao"
            '
            'txtClassificacaoInternaFinal
            '
            Me.txtClassificacaoInternaFinal.Name = "txtClassificacaoInternaFinal"
            Me.txtClassificacaoInternaFinal.Value = "= Fields.ClassificacaoInternaFinal"
            '
            'txtClassificacaoFinalDisciplina
            '
            Me.txtClassificacaoFinalDisciplina.Name = "txtClassificacaoFinalDisciplina"
            Me.txtClassificacaoFinalDisciplina.Value = "= Fields.ClassificacaoFinalDisciplina"
            '
            'txtA_Previstas
            '
            Me.txtA_Previstas.Name = "txtA_Previstas"
            Me.txtA_Previstas.Value = "= Fields.A_Previstas"
            '
            'txtA_Dadas
            '
            Me.txtA_Dadas.Name = "txtA_Dadas"
            Me.txtA_Dadas.Value = "= Fields.A_Dadas"
            '
            'txtA_Assistidas
            '
            Me.txtA_Assistidas.Name = "txtA_Assistidas"
            Me.txtA_Assistidas.Value = "= Fields.A_Assistidas"
            '
            'txtF_Injustificadas
            '
            Me.txtF_Injustificadas.Name = "txtF_Injustificadas"
            Me.txtF_Injustificadas.Value = "= Fields.F_Injustificadas"
            '
            'txtF_Material
            '
            Me.txtF_Material.Name = "txtF_Material"
            Me.txtF_Material.Value = "= Fields.F_Material"
            '
            'txtF_TPC
            '
            Me.txtF_TPC.Name = "txtF_TPC"
            Me.txtF_TPC.Value = "= Fields.F_TPC"
            '
            'txtLimite_FI
            '
            Me.txtLimite_FI.Name = "txtLimite_FI"
            Me.txtLimite_FI.Value = "= Fields.Limite_FI"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtDisciplina, Me.txtCompConhecimento, Me.txtMeTrabalhos, Me.txtAutResponsabilidade, Me.txtEmpenho, Me.txtComportamento, Me.txtClassificacao, Me.txtClassificacaoInternaFinal, Me.txtClassificacaoFinalDisciplina, Me.txtA_Previstas, Me.txtA_Dadas, Me.txtA_Assistidas, Me.txtF_Injustificadas, Me.txtF_Material, Me.txtF_TPC, Me.txtLimite_FI})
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
        Friend WithEvents txtNome As Telerik.Reporting.TextBox
        Friend WithEvents txtProcesso As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtPeriodo As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoLetivo As Telerik.Reporting.TextBox
        Friend WithEvents txtLegenda As Telerik.Reporting.TextBox
        Friend WithEvents txtApreciacaoGlobal As Telerik.Reporting.TextBox
        Friend WithEvents txtTextoApreciacaoGlobalNegativa As Telerik.Reporting.TextBox
        Friend WithEvents txtTextoApreciacaoGlobalPositiva As Telerik.Reporting.TextBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtDisciplina As Telerik.Reporting.TextBox
        Friend WithEvents txtCompConhecimento As Telerik.Reporting.TextBox
        Friend WithEvents txtMeTrabalhos As Telerik.Reporting.TextBox
        Friend WithEvents txtAutResponsabilidade As Telerik.Reporting.TextBox
        Friend WithEvents txtEmpenho As Telerik.Reporting.TextBox
        Friend WithEvents txtComportamento As Telerik.Reporting.TextBox
        Friend WithEvents txtClassificacao As Telerik.Reporting.TextBox
        Friend WithEvents txtClassificacaoInternaFinal As Telerik.Reporting.TextBox
        Friend WithEvents txtClassificacaoFinalDisciplina As Telerik.Reporting.TextBox
        Friend WithEvents txtA_Previstas As Telerik.Reporting.TextBox
        Friend WithEvents txtA_Dadas As Telerik.Reporting.TextBox
        Friend WithEvents txtA_Assistidas As Telerik.Reporting.TextBox
        Friend WithEvents txtF_Injustificadas As Telerik.Reporting.TextBox
        Friend WithEvents txtF_Material As Telerik.Reporting.TextBox
        Friend WithEvents txtF_TPC As Telerik.Reporting.TextBox
        Friend WithEvents txtLimite_FI As Telerik.Reporting.TextBox
    End Class
End Namespace
