' Sends a list of evaluation records as a JSON POST via RestSharp and interprets the reply as an
' ApiResponses wrapper. The base class holds the server URL and API key and builds the headers for
' each request. The derived class appends the fixed endpoint path. It returns the server's object
' on success, and otherwise an error result that carries records and a message.
Imports System.Linq

Imports TalroZo.RepositorioAvaliacoes.Model

Imports RestSharp

Namespace RepositorioAvaliacoes.Client

Public Class RepositorioAvaliacoesApiClient


    ''' <summary>
    ''' Public fields, set by the constructor and read when each request is built.
    ''' </summary>
    Public BaseUrl As String = ""
    Public Key As String = ""

    Public Sub New(ByVal url As String, apiKey As String)
        BaseUrl = url
        Key = apiKey
    End Sub

    ''' <summary>
    ''' Builds a new dictionary per call. The key travels in an "apikey" header next to the JSON
    ''' content headers.
    ''' </summary>
    Protected Function GetCommonHeaders() As Dictionary(Of String, String)
        Dim headers = New Dictionary(Of String, String)()
        headers.Add("Accept", "application/json")
        headers.Add("Content-Type", "application/json")
        headers.Add("apikey", Key)
        Return headers
    End Function

End Class

Public Class RepositorioAvaliacoes
    Inherits RepositorioAvaliacoesApiClient

    Public Const BaseEndpoint As String = "/api/repositorioavaliacoes/"

    Private Const MsgGenericError As String = "Não foi possível realizar o envio das Avaliações."

    Public Sub New(ByVal url As String, ByVal key As String)
        MyBase.New(url, key)
    End Sub

    Public Function TryEnvioAvaliacoes(toSend As List(Of RepositorioAvaliacoesModel)) As ApiResponses(Of List(Of RepositorioAvaliacoesModel))
        ' Trimming prevents a double slash when BaseUrl already ends with "/", because the
        ' endpoint path starts with one.
        Dim endpointUrl = BaseUrl.TrimEnd("/"c) + BaseEndpoint
        Dim responses = New ApiResponses(Of List(Of RepositorioAvaliacoesModel))

        Try
            Dim request As IRestRequest = New RestRequest(Method.POST).AddHeaders(GetCommonHeaders()).AddJsonBody(toSend)
            Dim client As IRestClient = New RestClient(endpointUrl).UseNewtonsoftJsonDeserializer()
            Dim validation = client.TryExecuteRequest(Of ApiResponses(Of List(Of RepositorioAvaliacoesModel)))(request, Nothing)
            ' When the helper gives back Nothing, the caller still gets its own records, paired
            ' with the generic message.
            If validation Is Nothing Then
                Return ApiResponses(Of List(Of RepositorioAvaliacoesModel)).FromError(toSend, MsgGenericError)
            End If

            If Not validation.IsValid Then
                ' When the server echoed records, those are returned with its message; otherwise
                ' the records that were sent are.
                If validation.ResultObject Is Nothing OrElse validation.ResultObject.Data Is Nothing OrElse Not validation.ResultObject.Data.Any() Then
                    Return ApiResponses(Of List(Of RepositorioAvaliacoesModel)).FromError(toSend, validation.Message)
                Else
                    Return ApiResponses(Of List(Of RepositorioAvaliacoesModel)).FromError(validation.ResultObject.Data, validation.Message)
                End If
            End If

            ' On success the server's response object is passed through unchanged.
            Return validation.ResultObject

        Catch ex As Exception
            ' On an exception the record list is empty. The message is the generic text followed
            ' by the full exception text, including its stack trace.
            Return ApiResponses(Of List(Of RepositorioAvaliacoesModel)).FromError(New List(Of RepositorioAvaliacoesModel)(), MsgGenericError + ex.ToString())
        End Try

    End Function

End Class
End Namespace
