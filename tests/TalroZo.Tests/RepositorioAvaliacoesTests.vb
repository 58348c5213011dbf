Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports TalroZo.RepositorioAvaliacoes

Public Class RepositorioAvaliacoesTests

    <Fact>
    Public Sub ARefusedSendWhoseReplyHasNoItemsGivesBackTheSentListAndTheServersMessage()
        ' Starting a listener on port 0 lets the system pick a free port. The port is read and
        ' released so that HttpListener can take it.
        Dim livre As New TcpListener(IPAddress.Loopback, 0)
        livre.Start()
        Dim porto = CType(livre.LocalEndpoint, IPEndPoint).Port
        livre.Stop()

        Dim endereco = $"http://localhost:{porto}/"
        Using servidor As New HttpListener()
            servidor.Prefixes.Add(endereco)
            servidor.Start()
            ' A background task answers one request with status 400 and a JSON body whose OK is
            ' false and whose Data is null.
            Dim resposta = Threading.Tasks.Task.Run(
                Sub()
                    Dim ctx = servidor.GetContext()
                    Dim corpo = Encoding.UTF8.GetBytes("{""OK"":false,""Message"":""Chave recusada"",""Data"":null}")
                    ctx.Response.StatusCode = 400
                    ctx.Response.ContentType = "application/json"
                    ctx.Response.OutputStream.Write(corpo, 0, corpo.Length)
                    ctx.Response.Close()
                End Sub)

            Dim enviadas As New List(Of RepositorioAvaliacoesModel) From {New RepositorioAvaliacoesModel With {.NIF = "123456789"}}
            Dim resultado = New TalroZo.RepositorioAvaliacoes.Client.RepositorioAvaliacoes(endereco, "chave").TryEnvioAvaliacoes(enviadas)
            ' The send runs while the task serves the request. The wait is bounded to 5 seconds so
            ' the task cannot hang the test.
            resposta.Wait(5000)

            ' With no items in the reply, Data is the very list that was sent, and the message
            ' carries the server's text.
            Assert.False(resultado.OK)
            Assert.Same(enviadas, resultado.Data)
            Assert.Contains("Chave recusada", resultado.Message)
        End Using
    End Sub

End Class
