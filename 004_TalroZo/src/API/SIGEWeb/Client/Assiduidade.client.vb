Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb.Client
    ''' <summary>
    ''' The access records (entries and exits) that SIGE keeps for the users.
    ''' </summary>
    Public Class Assiduidade
        Inherits BaseInovarSigeApiClient
        Private Const BaseEndpoint As String = "/Assiduidade/"
        Private ReadOnly Endpoint As String

        Public Sub New()
            MyBase.New()

            Endpoint = BaseUrl.TrimEnd("/"c) + BaseEndpoint
        End Sub

        ''' <summary>
        ''' The records between req.De and req.Ate of the users whose external IDs (NIFs) are given.
        ''' </summary>
        Public Function ByExternalIDs(req As ApiSigeAssiduidadeRequest) As ApiSigeResult(Of List(Of ApiSigeAssiduidade))
            Dim request As IRestRequest = New RestSharp.RestRequest("ByExternalIDs", RestSharp.Method.POST)
            request.AddJsonBody(req)

            Return TryMakeRequest(Of List(Of ApiSigeAssiduidade))(request, Endpoint, Nothing)
        End Function
    End Class
End Namespace
