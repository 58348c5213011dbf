Imports Newtonsoft.Json
Imports RestSharp

''' <summary>
''' The client of SIGE's Unicard access controller (the "magic/" address of the school's SIGE
''' portal): the access records (card swipes) of the users whose external IDs (NIFs) are asked, at
''' the given access points, between two times.
''' </summary>
Public Class UnicardRestService

    Private Const TimeOutMiliSeconds As Integer = 100000

    Public Class RequestAcessos
        Public Property ExternalIDS As List(Of String)
        Public Property De As Date
        Public Property Ate As Date
        Public Property IDsPontosDeAcesso As List(Of Long)
    End Class

    ''' <summary>
    ''' One access record, with the fields of SIGE's record as the SIGE API's ApiSigeAssiduidade holds them.
    ''' </summary>
    Public Class ApiAcesso
        Public Property ID As Long
        Public Property Data As DateTime
        Public Property PontoAcesso As String
        Public Property Local As String
        Public Property Sentido As String
        Public Property Resultado As String
        Public Property Autorizado As Boolean
        Public Property UtilizadorExternalID As String
        Public Property CodigoEscolaMISI As String
    End Class

    ''' <summary>
    ''' Throws when the controller does not answer 200, so that a failed request is never taken for
    ''' a range without swipes (the callers replace the stored day logs with what this returns).
    ''' </summary>
    Public Shared Function DaAcessos(BaseURI As String, Request As RequestAcessos) As List(Of ApiAcesso)
        Dim client As New RestClient(BaseURI) With {.Timeout = TimeOutMiliSeconds}
        ' The route is the method's own name under the controller, as the SIGE API's Assiduidade client posts its request to its route.
        Dim req As New RestRequest("Acessos", Method.POST)
        req.AddHeader("Accept", "application/json")
        req.AddParameter("application/json", JsonConvert.SerializeObject(Request), ParameterType.RequestBody)

        Dim response As IRestResponse = client.Execute(req)
        If response.ResponseStatus <> ResponseStatus.Completed Then
            Throw New InvalidOperationException("Não foi possível obter os acessos do SIGE: " & If(response.ErrorMessage, response.ResponseStatus.ToString()))
        End If
        If response.StatusCode <> Net.HttpStatusCode.OK Then
            Throw New InvalidOperationException("Não foi possível obter os acessos do SIGE: " & CInt(response.StatusCode) & " " & response.StatusDescription & ": " & response.Content)
        End If

        Return If(JsonConvert.DeserializeObject(Of List(Of ApiAcesso))(response.Content), New List(Of ApiAcesso))
    End Function

End Class
