' Sends text to a remote summarising HTTP endpoint and returns the reply as an AIResult.
' AskForSintese joins the notes into one prompt and hands it to AskAI. AskAI posts the prompt as
' JSON with a bearer key, then turns the response, or any exception, into an AIResult carrying
' Success and error text.
Imports Newtonsoft.Json
Imports RestSharp
''' <summary>
''' Serviço para comunicar com API da AskToAI.com
''' </summary>
Namespace GLOBAL_
Public Class AskToAIService
    Private Const BaseURL As String = "https://bi.summary-service.example"
    Private Const AskURL As String = "/api/summarize"

    ''' <summary>
    ''' The key is looked up again on every access, and ?.Key yields Nothing when the lookup finds
    ''' no entry.
    ''' </summary>
    Private Shared ReadOnly Property ApiKey() As String
        Get
            Return i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.ASKTOAI_API.Id)?.Key
        End Get
    End Property

    ''' <summary>
    ''' Serialised as the request body, so the property name sets the JSON field name.
    ''' </summary>
    Public Class Prompt
        Public Property text As String
    End Class

    ''' <summary>
    ''' Deserialisation fills resumo, and AskAI sets Success and ErrorMsg itself.
    ''' </summary>
    Public Class AIResult
        Public Property resumo As String
        Public Property Success As Boolean
        Public Property ErrorMsg As String
    End Class

    ''' <summary>
    ''' Pergunta diretamente à API da AskToAI.com
    ''' </summary>
    ''' <param name="prompt">1000 tokens = 750 words</param>
    ''' <returns></returns>
    Public Shared Function AskAI(prompt As String) As AIResult
        Try
            Dim oRestClient As New RestSharp.RestClient(BaseURL)
            Dim oRestRequest As New RestSharp.RestRequest(AskURL, Method.POST)
            oRestRequest.AddHeader("Authorization", $"Bearer {ApiKey}")
            oRestRequest.AddJsonBody(New Prompt With {
                .text = prompt
            })

            Dim oResult = oRestClient.Execute(Of AIResult)(oRestRequest)
            ' Only status 200 counts as success; any other status, including other 2xx codes,
            ' returns the failure result.
            If (oResult.StatusCode = Net.HttpStatusCode.OK) Then
                Dim oData As AIResult = oResult.Data
                oData.Success = True
                Return oData
            End If

            Return New AIResult With {
                .Success = False,
                .ErrorMsg = oResult.ErrorMessage
            }
        Catch ex As Exception
            ' Exceptions are not rethrown, and the full ToString text, stack trace included, goes
            ' into ErrorMsg.
            Return New AIResult With {
                .Success = False,
                .ErrorMsg = ex.ToString()
            }
        End Try
    End Function

    ''' <summary>
    ''' Junta a lista de anotações recebida num prompt para solicitar uma síntese ao AI Agent
    ''' </summary>
    ''' <param name="lAnotacoes"></param>
    ''' <returns></returns>
    Public Shared Function AskForSintese(lAnotacoes As List(Of String)) As AIResult
        Dim sPrompt As String = ""

        ' An empty list still sends an empty prompt, and a null list makes String.Join throw here,
        ' outside any Try.
        sPrompt &= String.Join(Environment.NewLine, lAnotacoes)

        Return AskAI(sPrompt)
    End Function
End Class
End Namespace
