Imports RestSharp

''' <summary>
''' Nothing normally listens on loopback port 9, so TryExecuteRequest should return an invalid
''' result with a non-empty message and no object instead of throwing.
''' </summary>
Public Class RestClientExtensionsTests

    <Fact>
    Public Sub AServiceThatCannotBeReachedGivesAnInvalidResultWithTheTransportError()
        Dim client As IRestClient = New RestClient("http://127.0.0.1:9/api/")
        Dim request As IRestRequest = New RestRequest("GetProcessList", Method.GET)

        Dim resultado = client.TryExecuteRequest(Of List(Of String))(request, Nothing)

        Assert.False(resultado.IsValid)
        Assert.False(String.IsNullOrEmpty(resultado.Message))
        Assert.Null(resultado.ResultObject)
    End Sub

End Class
