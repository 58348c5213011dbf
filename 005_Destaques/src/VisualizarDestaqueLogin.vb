' Fills a login footer view from a view model with two highlights and two colours, and opens a web
' page when the logo is clicked.
Imports System.Drawing
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports MilaLia.Core
Imports MilaLia.Gizmox

Public Class VisualizarDestaqueLogin

    ''' <summary>
    ''' Both highlights in p are read without checks, so each must be set before this is called.
    ''' </summary>
    Public Sub PopulateForm(p As MenuDestaquesVM.LoginFooter)
        Me.LblNomeSec1.Text = p.destaque1.NomeSeccao
        Me.LblNomeSec2.Text = p.destaque2.NomeSeccao

        Me.LblTitulo1.Text = p.destaque1.Titulo
        Me.LblTitulo2.Text = p.destaque2.Titulo

        ' Each message sits in an identical styled span, so a style change must be made on both
        ' lines.
        Me.HtmlBox1.Html = "<span  style=""font-size:11px; color:white; font-family:Arial"">" & p.destaque1.Mensagem & "</span>"
        Me.HtmlBox2.Html = "<span style=""font-size:11px; color:white; font-family:Arial"">" & p.destaque2.Mensagem & "</span>"

        Me.BackColor = p.corFundo
        Me.PnlFooter.BackColor = p.corFooter

        Me.PbLogoGalmelio.BackgroundImage = MyResources.GetImage(MyResourcesImages.LogoGalmelioSplash)
        ' The year comes from the clock on each call, so the notice shows the current year.
        Me.lblCopy.Text = $"Empresa Exemplo - Sistemas de Informação© {DateTime.Now.Year} - Todos os direitos reservados {Environment.NewLine}www.empresa-exemplo.example | geral@empresa-exemplo.example | +351 200 000 000"

    End Sub

    ''' <summary>
    ''' This works whether or not PopulateForm has run.
    ''' </summary>
    Private Sub PbLogoGalmelio_Click(sender As Object, e As EventArgs) Handles PbLogoGalmelio.Click
        Link.Open("http://www.empresa-exemplo.example/")
    End Sub

End Class
