' Wraps the meal endpoints of the SIGE web API under one base address, built once in the
' constructor from the inherited BaseUrl. Each public method creates a RestSharp request that
' names one resource relative to that address. It then adds query parameters or a JSON body and
' passes the request, with the shared Endpoint, to the inherited TryMakeRequest, which returns the
' typed result. No method keeps state between calls, so they can be called in any order.
Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb.Client
    Public Class Refeicoes
        Inherits BaseInovarSigeApiClient
        Private Const BaseEndpoint As String = "/Refeicoes/"
        ''' <summary>
        ''' Holds the absolute base address for every request in this class. It is typed Object, but
        ''' the constructor assigns it a String.
        ''' </summary>
        Private ReadOnly Endpoint As Object

        Public Sub New()
            MyBase.New()

            ' Trimming the trailing slash first keeps a single separator, so a base of "x/" or "x"
            ' both become "x/Refeicoes/".
            Endpoint = BaseUrl.TrimEnd("/"c) + BaseEndpoint
        End Sub

        Public Function TryGetEntreDatas(utilizadorId As Int64, inicio As DateTime, fim As DateTime) As ApiSigeResult(Of List(Of ApiRefeicao))
            Dim request As IRestRequest = New RestSharp.RestRequest("EntreDatas", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            ' The yyyy-MM-dd format sends only the calendar day, so any time of day on inicio and
            ' fim is dropped before the request leaves.
            request.AddQueryParameter("inicio", inicio.ToString("yyyy-MM-dd"))
            request.AddQueryParameter("fim", fim.ToString("yyyy-MM-dd"))

            Return TryMakeRequest(Of List(Of ApiRefeicao))(request, Endpoint, Nothing)
        End Function

        ''' <summary>
        ''' All five identifiers go out as plain decimal strings. Zero or negative values are sent
        ''' unchanged, since nothing here checks them.
        ''' </summary>
        Public Function TryGetEmenta(utilizadorId As Int64, data As DateTime, periodoId As Int64, produtoId As Int64, refeitorioId As Int64) As ApiSigeResult(Of ApiEmenta)
            Dim request As IRestRequest = New RestSharp.RestRequest("Ementa", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddQueryParameter("data", data.ToString("yyyy-MM-dd"))
            request.AddQueryParameter("periodoID", periodoId.ToString())
            request.AddQueryParameter("produtoID", produtoId.ToString())
            request.AddQueryParameter("refeitorioID", refeitorioId.ToString())

            Return TryMakeRequest(Of ApiEmenta)(request, Endpoint, Nothing)
        End Function

        Public Function TryGetEmentasDoDia(ementas As List(Of ApiEmentaDoDia)) As ApiSigeResult(Of List(Of ApiEmentasDoDia))
            Dim request As IRestRequest = New RestSharp.RestRequest("EmentasDoDia", RestSharp.Method.POST)
            ' The list is serialized as the JSON array body of the POST, not as query parameters.
            request.AddJsonBody(ementas)

            Return TryMakeRequest(Of List(Of ApiEmentasDoDia))(request, Endpoint, Nothing)
        End Function

        Public Function TryMarcar(utilizadorId As Int64, items As List(Of RefeicoesInfo)) As ApiSigeResult
            Dim request As IRestRequest = New RestSharp.RestRequest("Marcar", RestSharp.Method.POST)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddJsonBody(items)

            ' Uses the non-generic TryMakeRequest, so the caller gets only the outcome of the
            ' booking and no payload.
            Return TryMakeRequest(request, Endpoint, Nothing)
        End Function

        Public Function TryGetPeriodos() As ApiSigeResult(Of List(Of ApiPeriodoInfo))
            Dim request As RestSharp.RestRequest = New RestSharp.RestRequest("Periodos", RestSharp.Method.GET)

            Return TryMakeRequest(Of List(Of ApiPeriodoInfo))(request, Endpoint, Nothing)
        End Function

        Public Function TryGetRefeicoesMarcadas(utilizadorId As Int64, inicio As DateTime, fim As DateTime) As ApiSigeResult(Of List(Of ApiRefeicaoMarcada))
            Dim request As IRestRequest = New RestSharp.RestRequest("RefeicoesMarcadas", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddQueryParameter("inicio", inicio.ToString("yyyy-MM-dd"))
            request.AddQueryParameter("fim", fim.ToString("yyyy-MM-dd"))

            Return TryMakeRequest(Of List(Of ApiRefeicaoMarcada))(request, Endpoint, Nothing)
        End Function

        ''' <summary>
        ''' Unlike TryGetRefeicoesMarcadas, only a start day is sent, and the result is typed as the
        ''' same ApiRefeicao list that TryGetEntreDatas returns.
        ''' </summary>
        Public Function TryGetRefeicoesMarcadasLista(utilizadorId As Int64, inicio As DateTime) As ApiSigeResult(Of List(Of ApiRefeicao))
            Dim request As IRestRequest = New RestSharp.RestRequest("RefeicoesMarcadasLista", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddQueryParameter("inicio", inicio.ToString("yyyy-MM-dd"))

            Return TryMakeRequest(Of List(Of ApiRefeicao))(request, Endpoint, Nothing)
        End Function
    End Class
End Namespace
