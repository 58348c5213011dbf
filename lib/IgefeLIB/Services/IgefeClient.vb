Imports System.Configuration
Imports System.Net.Http
Imports System.Text

Namespace Services

    ''' <summary>
    ''' The HTTP connection to the IGeFE services: the base address and credentials come from the running
    ''' program's appSettings ("IgefeLIB.Url", "IgefeLIB.User", "IgefeLIB.Password").
    ''' </summary>
    Public NotInheritable Class IgefeClient

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property BaseUrl As String
            Get
                Return ConfigurationManager.AppSettings("IgefeLIB.Url")
            End Get
        End Property

        Private Shared Function CreateClient() As HttpClient
            Dim client As New HttpClient() With {.BaseAddress = New Uri(BaseUrl.TrimEnd("/"c) & "/"), .Timeout = TimeSpan.FromMinutes(5)}
            Dim user = ConfigurationManager.AppSettings("IgefeLIB.User")
            If Not String.IsNullOrEmpty(user) Then
                Dim token = Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":" & ConfigurationManager.AppSettings("IgefeLIB.Password")))
                client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", token)
            End If
            Return client
        End Function

        ''' <summary>
        ''' Posts a JSON document to the operation and gives the service's reply ("STATUS: OK ..." when it
        ''' accepted it); a failure gives "STATUS: ERRO" with the reason.
        ''' </summary>
        Public Shared Function Post(operation As String, json As String) As String
            If String.IsNullOrEmpty(BaseUrl) Then Return "STATUS: ERRO - o endereço dos serviços IGeFE não está configurado (IgefeLIB.Url)."
            Try
                Using client = CreateClient(),
                      content As New StringContent(json, Encoding.UTF8, "application/json"),
                      response = client.PostAsync(operation, content).GetAwaiter().GetResult()
                    Dim body = response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                    If response.IsSuccessStatusCode Then Return body
                    Return "STATUS: ERRO - " & CInt(response.StatusCode) & " " & response.ReasonPhrase & If(String.IsNullOrEmpty(body), "", " - " & body)
                End Using
            Catch ex As Exception
                Return "STATUS: ERRO - " & ex.Message
            End Try
        End Function

        ''' <summary>Reads a JSON reply of the operation; Nothing when the service is not configured or fails.</summary>
        Public Shared Function GetJson(operation As String) As String
            If String.IsNullOrEmpty(BaseUrl) Then Return Nothing
            Try
                Using client = CreateClient(), response = client.GetAsync(operation).GetAwaiter().GetResult()
                    If Not response.IsSuccessStatusCode Then Return Nothing
                    Return response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
