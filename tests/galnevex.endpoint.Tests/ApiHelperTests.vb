Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports galnevex.endpoint

''' <summary>ApiHelper against a local HttpListener that answers one request and records what it got.</summary>
Public Class ApiHelperTests

    ''' <summary>
    ''' Takes a free loopback port, serves exactly one request on a background task, and copies that
    ''' request's method, content type, accept types and body into public fields for the test to
    ''' check.
    ''' </summary>
    Private Class OneRequestServer
        Implements IDisposable
        Public ReadOnly Url As String
        Private ReadOnly listener As New HttpListener()
        ''' <summary>
        ''' The server task writes these fields, and the tests read them only after Served.Wait(),
        ''' which puts the reads after the writes.
        ''' </summary>
        Public Method, ContentType, Accept, Body As String
        Public ReadOnly Served As Task

        Public Sub New(status As Integer, reply As String)
            ' Binding to port 0 lets the OS pick a free port; the probe is stopped again so that
            ' HttpListener can take the same port.
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Url = "http://localhost:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/api/x/"
            probe.Stop()
            listener.Prefixes.Add(Url)
            listener.Start()
            Served = Task.Run(Sub()
                                  ' GetContext blocks until the single request arrives, and no
                                  ' loop follows, so a second request is never answered.
                                  Dim context = listener.GetContext()
                                  Method = context.Request.HttpMethod
                                  ContentType = context.Request.ContentType
                                  ' The Accept header's types are joined with commas, so a request
                                  ' that asks for one type compares equal to that type alone.
                                  Accept = String.Join(",", context.Request.AcceptTypes)
                                  Using reader As New StreamReader(context.Request.InputStream)
                                      Body = reader.ReadToEnd()
                                  End Using
                                  ' The status is set before any bytes are written, and closing
                                  ' the response sends the reply to the client.
                                  Dim bytes = Text.Encoding.UTF8.GetBytes(reply)
                                  context.Response.StatusCode = status
                                  context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                  context.Response.Close()
                              End Sub)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

    <Fact>
    Public Sub GetResponse_ReturnsTheReplyOfAJsonGet()
        Using server As New OneRequestServer(200, "{""a"":1}")
            Assert.Equal("{""a"":1}", ApiHelper.GetResponse(server.Url))
            ' Waiting on Served makes sure the server has recorded the request before its fields
            ' are asserted.
            server.Served.Wait()
            Assert.Equal("GET", server.Method)
            ' GetResponse must ask for JSON in its Accept header.
            Assert.Equal("application/json", server.Accept)
        End Using
    End Sub

    <Fact>
    Public Sub PostResponse_SendsTheJsonBody()
        Using server As New OneRequestServer(200, "")
            ApiHelper.PostResponse(server.Url, "{""b"":2}")
            server.Served.Wait()
            Assert.Equal("POST", server.Method)
            Assert.Equal("application/json", server.ContentType)
            Assert.Equal("{""b"":2}", server.Body)
        End Using
    End Sub

    <Fact>
    Public Sub NonSuccessStatus_Throws()
        Using server As New OneRequestServer(404, "")
            ' A 404 or a 500 reaches the caller as a WebException rather than as a returned body;
            ' each server is disposed before the next one starts.
            Assert.Throws(Of WebException)(Function() ApiHelper.GetResponse(server.Url))
        End Using
        Using server As New OneRequestServer(500, "")
            Assert.Throws(Of WebException)(Sub() ApiHelper.PostResponse(server.Url, "{}"))
        End Using
    End Sub

End Class
