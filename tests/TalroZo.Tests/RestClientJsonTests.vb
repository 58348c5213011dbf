Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Newtonsoft.Json
Imports RestSharp

Public Class RestClientJsonTests

    Public Class Resposta
        ''' <summary>
        ''' Maps the reply's "nome_completo" key to Nome; only the Newtonsoft serializer reads this
        ''' attribute.
        ''' </summary>
        <JsonProperty("nome_completo")>
        Public Property Nome As String
    End Class

    <Fact>
    Public Sub AClientReadsItsRepliesByTheNamesTheModelGivesNewtonsoft()
        Dim porto As Integer
        ' Starting a listener on port 0 lets the system pick a free port. The port is read and
        ' released so that HttpListener can take it.
        Dim livre As New TcpListener(IPAddress.Loopback, 0)
        livre.Start()
        porto = CType(livre.LocalEndpoint, IPEndPoint).Port
        livre.Stop()

        Dim endereco = $"http://localhost:{porto}/"
        Using servidor As New HttpListener()
            servidor.Prefixes.Add(endereco)
            servidor.Start()
            ' A background task answers one request with JSON keyed "nome_completo".
            Dim resposta = Threading.Tasks.Task.Run(
                Sub()
                    Dim ctx = servidor.GetContext()
                    Dim corpo = Encoding.UTF8.GetBytes("{""nome_completo"":""Ana Silva""}")
                    ctx.Response.ContentType = "application/json"
                    ctx.Response.OutputStream.Write(corpo, 0, corpo.Length)
                    ctx.Response.Close()
                End Sub)

            ' Switching to Newtonsoft makes the client honour the JsonProperty name. That is why
            ' Nome is filled from "nome_completo".
            Dim client As IRestClient = New RestClient(endereco).UseNewtonsoftJsonDeserializer()
            Dim resultado = client.TryExecuteRequest(Of Resposta)(New RestRequest("avaliacoes", Method.GET), Nothing)
            resposta.Wait(5000)

            Assert.True(resultado.IsValid)
            Assert.Equal("Ana Silva", resultado.ResultObject.Nome)
        End Using
    End Sub

End Class
