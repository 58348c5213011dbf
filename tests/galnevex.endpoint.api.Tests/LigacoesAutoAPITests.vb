Imports System.Net
Imports System.Net.Sockets
Imports galnevex.endpoint.api
Imports MilaLia.Core.Shared
Imports Nancy.Hosting.Self

''' <summary>Requests to the LigacoesAutoAPI routes through the Nancy self-host. No SQL Server here, so a route
''' that reaches its handler answers 500 with the store's own error, which the test gets by calling the store directly.</summary>
Public Class LigacoesAutoAPITests
    Implements IDisposable

    ''' <summary>
    ''' Ends with a slash so that route paths can be appended directly.
    ''' </summary>
    Private ReadOnly baseUrl As String
    Private ReadOnly host As NancyHost

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own host on a fresh free
    ''' port, and Dispose stops that host afterwards.
    ''' </summary>
    Public Sub New()
        ' The port is found as in a one-shot probe: bind to port 0, read the port the OS assigned,
        ' then release it for NancyHost.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        baseUrl = "http://localhost:" & port & "/"
        host = New NancyHost(New Uri(baseUrl))
        host.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    ''' <summary>
    ''' Sends one request and returns the status code with the body text; a body, when given, is
    ''' sent as JSON.
    ''' </summary>
    Private Function Send(method As String, path As String, Optional body As String = Nothing) As Tuple(Of Integer, String)
        Dim request = CType(WebRequest.Create(baseUrl & path), HttpWebRequest)
        request.Method = method
        ' Only requests that have a body set a content type and write it; a GET passes Nothing.
        If body IsNot Nothing Then
            request.ContentType = "application/json"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(body)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Return Tuple.Create(CInt(response.StatusCode), reader.ReadToEnd())
        End Using
    End Function

    Private Shared Function StoreError(action As Action) As String
        ' Calls the store directly and returns the innermost exception's message; with no SQL
        ' Server the call must throw, and the route's 500 body is compared with this text.
        Return Assert.ThrowsAny(Of Exception)(action).GetBaseException().Message
    End Function

    <Fact>
    Public Sub GetEnderecos_ReachesTheService()
        Dim expected = StoreError(Sub() LigacoesAutoService.GetEnderecos(AppItem.Alunos))
        ' The route takes the app as its integer value in the path.
        Dim answer = Send("GET", "api/ligacoesautoapi/enderecos/" & CInt(AppItem.Alunos))
        Assert.Equal(500, answer.Item1)
        Assert.Equal(expected, answer.Item2)
    End Sub

    <Fact>
    Public Sub GetMyKeyToSend_ReachesTheService()
        Dim expected = StoreError(Sub() LigacoesAutoService.GetMyKeyToSend(AppItem.Alunos, AppItem.MilaLia))
        Dim answer = Send("GET", "api/ligacoesautoapi/GetMyKeyToSend/" & CInt(AppItem.Alunos) & "/" & CInt(AppItem.MilaLia))
        Assert.Equal(500, answer.Item1)
        Assert.Equal(expected, answer.Item2)
    End Sub

    <Fact>
    Public Sub PostEnderecos_ReachesTheStore()
        ' The bound address goes to ApiEndPoint.Set first, which is where the store is reached.
        Dim expected = StoreError(Sub() Call New MilaLia.Core.ApiEndPoint().Set(AppItem.Alunos, "http://localhost/alunos"))
        ' The path carries the app receiving the addresses; the body lists the addresses, each
        ' with its AppId as an integer and a URL.
        Dim answer = Send("POST", "api/ligacoesautoapi/" & CInt(AppItem.MilaLia),
                          "{""lEnderecos"":[{""AppId"":" & CInt(AppItem.Alunos) & ",""URL"":""http://localhost/alunos""}]}")
        Assert.Equal(500, answer.Item1)
        Assert.Equal(expected, answer.Item2)
    End Sub

    <Fact>
    Public Sub PostEnderecos_InvalidUrl_Answers400WithoutSaving()
        ' No SQL Server here: reaching the store would answer 500.
        Dim answer = Send("POST", "api/ligacoesautoapi/" & CInt(AppItem.MilaLia),
                          "{""lEnderecos"":[{""AppId"":" & CInt(AppItem.Alunos) & ",""URL"":""not an address""}]}")
        ' A 400 whose body names the bad URL shows that validation ran and stopped before the
        ' store, which would have answered 500.
        Assert.Equal(400, answer.Item1)
        Assert.Contains("not an address", answer.Item2)
    End Sub

    ''' <summary>
    ''' An unknown segment, an app id that is not a number, and a POST to a path routed only for GET
    ''' all answer 404.
    ''' </summary>
    <Theory>
    <InlineData("GET", "api/ligacoesautoapi/unknown/1")>
    <InlineData("GET", "api/ligacoesautoapi/enderecos/abc")>
    <InlineData("POST", "api/ligacoesautoapi/enderecos/1")>
    Public Sub UnknownRoutes_Answer404(method As String, path As String)
        ' POST cases send an empty JSON object so that the request still has a body.
        Assert.Equal(404, Send(method, path, If(method = "POST", "{}", Nothing)).Item1)
    End Sub

End Class
