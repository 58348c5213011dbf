Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Threading
Imports Destaques.Destaques
Imports SWF = System.Windows.Forms

''' <summary>
''' The screens and the logo upload, run under a display (xvfb-run).
''' </summary>
Public Class ScreensTests

    ''' <summary>
    ''' Joins a control's text with the texts of all its descendants, depth first, so a message in
    ''' any nested label can be found.
    ''' </summary>
    Private Shared Function Texts(c As SWF.Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of SWF.Control).Select(AddressOf Texts))
    End Function

    ''' <summary>
    ''' Runs the message loop in 20 ms steps until the form disposes itself or the time runs out,
    ''' and returns the elapsed milliseconds so a caller can tell when the form closed.
    ''' </summary>
    Private Shared Function Pump(f As SWF.Form, milliseconds As Integer) As Long
        Dim sw = Stopwatch.StartNew()
        Do While Not f.IsDisposed AndAlso sw.ElapsedMilliseconds < milliseconds
            SWF.Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return sw.ElapsedMilliseconds
    End Function

    <Fact>
    Public Sub AShortLegendShowsItsMessageAndClosesItselfAfterTwoSeconds()
        Dim legenda As New JLegenda
        legenda.Show()

        legenda.SetMessage("Destaque gravado", JLegenda.Time.Short)

        Assert.Contains("Destaque gravado", Texts(legenda))
        Dim elapsed = Pump(legenda, 6000)
        Assert.True(legenda.IsDisposed)
        ' Short is expected to close the legend after about two seconds, and the range 1500 to
        ' 4500 ms allows for the 20 ms polling and a slow display.
        Assert.InRange(elapsed, 1500, 4500)
    End Sub

    <Fact>
    Public Sub ALegendWithNoTimeStaysOpenUntilClicked()
        Dim legenda As New JLegenda
        legenda.Show()
        legenda.SetMessage("Clique para fechar", JLegenda.Time.None)

        Pump(legenda, 2500)
        Assert.False(legenda.IsDisposed)

        ' The first child is taken as the message label; OnClick is protected, so it is invoked by
        ' reflection to act as a click, after which the legend is expected to be disposed.
        Dim label = CType(legenda, SWF.Control).Controls(0)
        GetType(SWF.Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(label, {EventArgs.Empty})
        Assert.True(legenda.IsDisposed)
    End Sub

    <Fact>
    Public Sub TheLoginFooterShowsBothSectionsInItsColours()
        Dim ecra As New VisualizarDestaqueLogin
        ecra.PopulateForm(New MenuDestaquesVM.LoginFooter With {
            .destaque1 = New Destaque("Avisos", "Matrículas", "Abertas até <b>dia 5</b>", True),
            .destaque2 = New Destaque("Eventos", "Festa", "Sábado", True),
            .corFundo = Color.Navy, .corFooter = Color.DarkOrange})

        ' Controls.Find searches all descendants, and Single fails the test if a name is missing
        ' or used twice.
        Dim find = Function(name As String) ecra.Controls.Find(name, True).Single()
        Assert.Equal({"Avisos", "Matrículas", "Eventos", "Festa"}, {"LblNomeSec1", "LblTitulo1", "LblNomeSec2", "LblTitulo2"}.Select(Function(n) find(n).Text))
        ' The message goes into the HTML box unescaped, with its markup kept, and is followed by a
        ' closing span.
        Assert.Contains("Abertas até <b>dia 5</b></span>", DirectCast(find("HtmlBox1"), Gizmox.WebGUI.Forms.HtmlBox).Html)
        Assert.Equal(Color.Navy, ecra.BackColor)
        Assert.Equal(Color.DarkOrange, find("PnlFooter").BackColor)
        Assert.Contains(DateTime.Now.Year.ToString(), find("lblCopy").Text)
    End Sub

    <Fact>
    Public Sub OnlyA220By100LogoReachesTheStore()
        ' The table is taken as made, so the constructor makes no store call.
        GetType(FicheirosDB).GetField("DataStoreCreated", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, True)
        ' No server here: any store call fails, and the upload then warns of a store error.
        Dim db As New FicheirosDB("")
        ' Saves a blank PNG of the given size to a temporary file, uploads it under the 2024 key,
        ' then reads and closes the newest "Aviso" window and returns its text.
        Dim warned = Function(size As Size) As String
                         Dim file = Path.GetTempFileName()
                         Using img As New Bitmap(size.Width, size.Height)
                             img.Save(file, ImageFormat.Png)
                         End Using
                         db.SendFileToSaveToDB(file, MenuDestaquesVM.GeraChave(2024, "P"))
                         Dim aviso = SWF.Application.OpenForms.Cast(Of SWF.Form).Last(Function(f) f.Text = "Aviso")
                         Dim shown = Texts(aviso)
                         aviso.Close()
                         Return shown
                     End Function

        ' Right proportions, wrong size: refused before any store call.
        Assert.Contains("(220px x 100px)", warned(New Size(440, 200)))
        ' A 220 by 100 image passes the size check and reaches the store, which fails with no
        ' server, so the warning is the store error.
        Assert.Contains("Erro ao guardar o Logotipo", warned(New Size(220, 100)))
    End Sub

End Class
