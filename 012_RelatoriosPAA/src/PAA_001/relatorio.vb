' Fills the report's text boxes and logo from a Construtor when the report is built, then
' SetToReport binds a list of Formula items as its data.
Imports MilaLia.Core.Relatorios.Extensibility

Namespace PAA_001
Partial Public Class relatorio
    Inherits Styler
    Public Sub New(ByVal d As Construtor)
        ' This call is required by the designer.
        InitializeComponent()
        ' This must follow InitializeComponent, because the designer creates these controls there.
        txtestadoProposta.Style.BackgroundColor = Styler.CorFundoCabecalho
        txtTituloRelatorio.Style.BackgroundColor = Styler.CorFundoCabecalho
        With d
            txtEmailEscola.Value = "Email: " & .EmailEscola
            txtFaxEscola.Value = "Fax: " & .FaxEscola
            txtMoradaEscola.Value = .MoradaEscola
            txtTelfEscola.Value = "Telf: " & .TelfEscola

            txtestadoProposta.Value = .EstadoProposta

            txtIDRelatorio.Value = .IDRelatorio
            txtTituloRelatorio.Value = .TItuloRelatorio

            pbLogotipoCabecalho.Value = .LogotipoCabecalho

            ' The approval date box shows only when ComDataAprovacao is true.
            txtDataAprovacao.Visible = .ComDataAprovacao

        End With
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub SetToReport(ByVal item As List(Of Formula))
        ' Each call replaces the previously bound list.
        DataSource = item
    End Sub
End Class
End Namespace
