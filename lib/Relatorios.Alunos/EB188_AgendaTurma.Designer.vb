Namespace EB188_AgendaTurma
    Partial Class RelatorioEB188
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.txtAno = New Telerik.Reporting.TextBox()
            Me.txtMes = New Telerik.Reporting.TextBox()
            Me.txtData = New Telerik.Reporting.TextBox()
            Me.txtDatas = New Telerik.Reporting.TextBox()
            Me.txtEntreDatas = New Telerik.Reporting.TextBox()
            Me.txtAnoTurma = New Telerik.Reporting.TextBox()
            Me.txtTurma = New Telerik.Reporting.TextBox()
            Me.txtTempo = New Telerik.Reporting.TextBox()
            Me.txtAtividade = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtIDRelatorio
            '
            Me.txtIDRelatorio.Name = "txtIDRelatorio"
            Me.txtIDRelatorio.Value = "= Fields.IDRelatorio"
            '
            'txtAno
            '
            Me.txtAno.Name = "txtAno"
            Me.txtAno.Value = "= Fields.Ano"
            '
            'txtMes
            '
            Me.txtMes.Name = "txtMes"
            Me.txtMes.Value = "= Fields.Mes"
            '
            'txtData
            '
            Me.txtData.Name = "txtData"
            Me.txtData.Value = "= Fields.Data"
            '
            'txtDatas
            '
            Me.txtDatas.Name = "txtDatas"
            Me.txtDatas.Value = "= Fields.Datas"
            '
            'txtEntreDatas
            '
            Me.txtEntreDatas.Name = "txtEntreDatas"
            Me.txtEntreDatas.Value = "= Fields.EntreDatas"
            '
            'txtAnoTurma
            '
            Me.txtAnoTurma.Name = "txtAnoTurma"
            Me.txtAnoTurma.Value = "= Fields.AnoTurma"
            '
            'txtTurma
            '
            Me.txtTurma.Name = "txtTurma"
            Me.txtTurma.Value = "= Fields.Turma"
            '
            'txtTempo
            '
            Me.txtTempo.Name = "txtTempo"
            Me.txtTempo.Value = "= Fields.Tempo"
            '
            'txtAtividade
            '
            Me.txtAtividade.Name = "txtAtividade"
            Me.txtAtividade.Value = "= Fields.Atividade"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtIDRelatorio, Me.txtAno, Me.txtMes, Me.txtData, Me.txtDatas, Me.txtEntreDatas, Me.txtAnoTurma, Me.txtTurma, Me.txtTempo, Me.txtAtividade})
            Me.detail.Name = "detail"
            '
            'RelatorioEB188
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
            Me.Name = "RelatorioEB188"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
        Friend WithEvents txtAno As Telerik.Reporting.TextBox
        Friend WithEvents txtMes As Telerik.Reporting.TextBox
        Friend WithEvents txtData As Telerik.Reporting.TextBox
        Friend WithEvents txtDatas As Telerik.Reporting.TextBox
        Friend WithEvents txtEntreDatas As Telerik.Reporting.TextBox
        Friend WithEvents txtAnoTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtTurma As Telerik.Reporting.TextBox
        Friend WithEvents txtTempo As Telerik.Reporting.TextBox
        Friend WithEvents txtAtividade As Telerik.Reporting.TextBox
    End Class
End Namespace
