Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports TalroZo

Public Class sigeTests

    ''' <summary>
    ''' Listening on port 0 makes the system assign a free port. The port is read and the listener
    ''' released so HttpListener can bind it.
    ''' </summary>
    Private Shared Function PortoLivre() As Integer
        Dim livre As New TcpListener(IPAddress.Loopback, 0)
        livre.Start()
        Dim porto = CType(livre.LocalEndpoint, IPEndPoint).Port
        livre.Stop()
        Return porto
    End Function

    <Fact>
    Public Sub DaAcessosPostsTheRequestToTheControllersRouteAndReadsTheSwipes()
        Dim endereco = $"http://localhost:{PortoLivre()}/magic/"
        Dim caminho As String = Nothing
        Dim metodo As String = Nothing
        Dim pedido As String = Nothing
        Using servidor As New HttpListener()
            servidor.Prefixes.Add(endereco)
            servidor.Start()
            ' Serves a single request on a background task. It records the path, method and body,
            ' then answers with a one-element JSON array.
            Dim resposta = Threading.Tasks.Task.Run(
                Sub()
                    Dim ctx = servidor.GetContext()
                    caminho = ctx.Request.Url.AbsolutePath
                    metodo = ctx.Request.HttpMethod
                    Using leitor As New StreamReader(ctx.Request.InputStream)
                        pedido = leitor.ReadToEnd()
                    End Using
                    ' CodigoEscolaMISI arrives as a JSON number but is expected back as the text
                    ' "345678".
                    Dim corpo = Encoding.UTF8.GetBytes("[{""ID"":7,""Data"":""2026-03-02T08:15:00"",""Sentido"":""Entrada"",""UtilizadorExternalID"":""123456789"",""Autorizado"":true,""CodigoEscolaMISI"":345678}]")
                    ctx.Response.ContentType = "application/json"
                    ctx.Response.OutputStream.Write(corpo, 0, corpo.Length)
                    ctx.Response.Close()
                End Sub)

            Dim req As New UnicardRestService.RequestAcessos With {
                .ExternalIDS = New List(Of String) From {"123456789"}, .De = #3/2/2026#, .Ate = #3/2/2026 11:50:00 PM#,
                .IDsPontosDeAcesso = New List(Of Long) From {4}}
            ' DaAcessos adds Acessos to the base address and sends the request as a JSON POST.
            Dim acessos = UnicardRestService.DaAcessos(endereco, req)
            ' Waits up to five seconds for the server task, so the captured values are set before
            ' the asserts read them.
            resposta.Wait(5000)

            Assert.Equal("/magic/Acessos", caminho)
            Assert.Equal("POST", metodo)
            ' The body must carry ExternalIDS as a JSON array of strings.
            Assert.Contains("""ExternalIDS"":[""123456789""]", pedido)
            Assert.Single(acessos)
            Assert.Equal(7L, acessos(0).ID)
            ' A time with no zone comes back as the same clock time.
            Assert.Equal(#3/2/2026 8:15:00 AM#, acessos(0).Data)
            Assert.Equal("Entrada", acessos(0).Sentido)
            Assert.True(acessos(0).Autorizado)
            Assert.Equal("345678", acessos(0).CodigoEscolaMISI)
        End Using
    End Sub

    <Fact>
    Public Sub DaAcessosThrowsWhenTheControllerAnswersAnError()
        Dim endereco = $"http://localhost:{PortoLivre()}/magic/"
        Using servidor As New HttpListener()
            servidor.Prefixes.Add(endereco)
            servidor.Start()
            Dim resposta = Threading.Tasks.Task.Run(
                Sub()
                    Dim ctx = servidor.GetContext()
                    ' An HTTP 500 answer must surface as InvalidOperationException rather than as
                    ' an empty list.
                    ctx.Response.StatusCode = 500
                    ctx.Response.Close()
                End Sub)

            Assert.Throws(Of InvalidOperationException)(
                Function() UnicardRestService.DaAcessos(endereco, New UnicardRestService.RequestAcessos With {.ExternalIDS = New List(Of String)}))
            resposta.Wait(5000)
        End Using
    End Sub

    <Fact>
    Public Sub DaAcessosThrowsWhenNoControllerAnswers()
        Dim endereco = $"http://localhost:{PortoLivre()}/magic/"
        ' Nothing listens on the freed port, and that connection failure also surfaces as
        ' InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(
            Function() UnicardRestService.DaAcessos(endereco, New UnicardRestService.RequestAcessos With {.ExternalIDS = New List(Of String)}))
    End Sub

End Class
