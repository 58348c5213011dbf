Namespace EB012
    Partial Class Relatorio
        Inherits Telerik.Reporting.Report

        'NOTE: The following procedure is required by the telerik Reporting Designer
        'It can be modified using the telerik Reporting Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
            Me.txtTipoChefeServicosAdministrativos = New Telerik.Reporting.TextBox()
            Me.txtIDRelatorio = New Telerik.Reporting.TextBox()
            Me.txtTextoCoordenadorEscola = New Telerik.Reporting.TextBox()
            Me.detail = New Telerik.Reporting.DetailSection()
            Me.txtGrupoAvaliacoes = New Telerik.Reporting.TextBox()
            Me.txtResultadoFinal1 = New Telerik.Reporting.TextBox()
            Me.txtResultadoFinal2 = New Telerik.Reporting.TextBox()
            Me.txtResultadoFinal3 = New Telerik.Reporting.TextBox()
            Me.txtResultadoFinal4 = New Telerik.Reporting.TextBox()
            Me.txtTotalFaltas1 = New Telerik.Reporting.TextBox()
            Me.txtTotalFaltas2 = New Telerik.Reporting.TextBox()
            Me.txtTotalFaltas3 = New Telerik.Reporting.TextBox()
            Me.txtTotalFaltas4 = New Telerik.Reporting.TextBox()
            Me.txtInjustificadas1 = New Telerik.Reporting.TextBox()
            Me.txtInjustificadas2 = New Telerik.Reporting.TextBox()
            Me.txtInjustificadas3 = New Telerik.Reporting.TextBox()
            Me.txtInjustificadas4 = New Telerik.Reporting.TextBox()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'txtTipoChefeServicosAdministrativos
            '
            Me.txtTipoChefeServicosAdministrativos.Name = "txtTipoChefeServicosAdministrativos"
            '
            'txtIDRelatorio
            '
            Me.txtIDRelatorio.Name = "txtIDRelatorio"
            '
            'txtTextoCoordenadorEscola
            '
            Me.txtTextoCoordenadorEscola.Name = "txtTextoCoordenadorEscola"
            '
            'pageHeaderSection1
            '
            Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtTipoChefeServicosAdministrativos, Me.txtIDRelatorio, Me.txtTextoCoordenadorEscola})
            Me.pageHeaderSection1.Name = "pageHeaderSection1"
            '
            'txtGrupoAvaliacoes
            '
            Me.txtGrupoAvaliacoes.Name = "txtGrupoAvaliacoes"
            Me.txtGrupoAvaliacoes.Value = "= Fields.GrupoAvaliacoes"
            '
            'txtResultadoFinal1
            '
            Me.txtResultadoFinal1.Name = "txtResultadoFinal1"
            Me.txtResultadoFinal1.Value = "= Fields.ResultadoFinal1"
            '
            'txtResultadoFinal2
            '
            Me.txtResultadoFinal2.Name = "txtResultadoFinal2"
            Me.txtResultadoFinal2.Value = "= Fields.ResultadoFinal2"
            '
            'txtResultadoFinal3
            '
            Me.txtResultadoFinal3.Name = "txtResultadoFinal3"
            Me.txtResultadoFinal3.Value = "= Fields.ResultadoFinal3"
            '
            'txtResultadoFinal4
            '
            Me.txtResultadoFinal4.Name = "txtResultadoFinal4"
            Me.txtResultadoFinal4.Value = "= Fields.ResultadoFinal4"
            '
            'txtTotalFaltas1
            '
            Me.txtTotalFaltas1.Name = "txtTotalFaltas1"
            Me.txtTotalFaltas1.Value = "= Fields.TotalFaltas1"
            '
            'txtTotalFaltas2
            '
            Me.txtTotalFaltas2.Name = "txtTotalFaltas2"
            Me.txtTotalFaltas2.Value = "= Fields.TotalFaltas2"
            '
            'txtTotalFaltas3
            '
            Me.txtTotalFaltas3.Name = "txtTotalFaltas3"
            Me.txtTotalFaltas3.Value = "= Fields.TotalFaltas3"
            '
            'txtTotalFaltas4
            '
            Me.txtTotalFaltas4.Name = "txtTotalFaltas4"
            Me.txtTotalFaltas4.Value = "= Fields.TotalFaltas4"
            '
            'txtInjustificadas1
            '
            Me.txtInjustificadas1.Name = "txtInjustificadas1"
            Me.txtInjustificadas1.Value = "= Fields.Injustificadas1"
            '
            'txtInjustificadas2
            '
            Me.txtInjustificadas2.Name = "txtInjustificadas2"
            Me.txtInjustificadas2.Value = "= Fields.Injustificadas2"
            '
            'txtInjustificadas3
            '
            Me.txtInjustificadas3.Name = "txtInjustificadas3"
            Me.txtInjustificadas3.Value = "= Fields.Injustificadas3"
            '
            'txtInjustificadas4
            '
            Me.txtInjustificadas4.Name = "txtInjustificadas4"
            Me.txtInjustificadas4.Value = "= Fields.Injustificadas4"
            '
            'detail
            '
            Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtGrupoAvaliacoes, Me.txtResultadoFinal1, Me.txtResultadoFinal2, Me.txtResultadoFinal3, Me.txtResultadoFinal4, Me.txtTotalFaltas1, Me.txtTotalFaltas2, Me.txtTotalFaltas3, Me.txtTotalFaltas4, Me.txtInjustificadas1, Me.txtInjustificadas2, Me.txtInjustificadas3, Me.txtInjustificadas4})
            Me.detail.Name = "detail"
            '
            'Relatorio
            '
            Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail})
            Me.Name = "Relatorio"
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
        Friend WithEvents txtTipoChefeServicosAdministrativos As Telerik.Reporting.TextBox
        Friend WithEvents txtIDRelatorio As Telerik.Reporting.TextBox
        Friend WithEvents txtTextoCoordenadorEscola As Telerik.Reporting.TextBox
        Friend WithEvents detail As Telerik.Reporting.DetailSection
        Friend WithEvents txtGrupoAvaliacoes As Telerik.Reporting.TextBox
        Friend WithEvents txtResultadoFinal1 As Telerik.Reporting.TextBox
        Friend WithEvents txtResultadoFinal2 As Telerik.Reporting.TextBox
        Friend WithEvents txtResultadoFinal3 As Telerik.Reporting.TextBox
        Friend WithEvents txtResultadoFinal4 As Telerik.Reporting.TextBox
        Friend WithEvents txtTotalFaltas1 As Telerik.Reporting.TextBox
        Friend WithEvents txtTotalFaltas2 As Telerik.Reporting.TextBox
        Friend WithEvents txtTotalFaltas3 As Telerik.Reporting.TextBox
        Friend WithEvents txtTotalFaltas4 As Telerik.Reporting.TextBox
        Friend WithEvents txtInjustificadas1 As Telerik.Reporting.TextBox
        Friend WithEvents txtInjustificadas2 As Telerik.Reporting.TextBox
        Friend WithEvents txtInjustificadas3 As Telerik.Reporting.TextBox
        Friend WithEvents txtInjustificadas4 As Telerik.Reporting.TextBox
    End Class
End Namespace
