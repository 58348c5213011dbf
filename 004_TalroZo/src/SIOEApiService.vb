Imports RestSharp
Imports Newtonsoft.Json
Imports System.Threading

''' <summary>
''' Serviço para aceder à API pública do SIOE (sioeapi.dgaep.gov.pt)
''' Gere autenticação OAuth com cache de token e consultas de entidades
''' </summary>
Public Class SIOEApiService
    ''' <summary>
    ''' Every request goes to this host. The login POST and the data POSTs send the same
    ''' applicationid, origin and referer headers.
    ''' </summary>
    Private Const BASE_URL As String = "https://sioeapi.dgaep.gov.pt"
    Private Const APP_ID As String = "YOUR_SIOE_APPLICATION_ID"
    Private Const TIMEOUT_MS As Integer = 30000

    ' Credencial obtida a partir do CredentialManager
    Private Shared ReadOnly Property AUTH_KEY As String
        Get
            ' Read again on each login, so a changed stored key applies to the next login. If
            ' no key is stored, auth_key is sent as null.
            Return i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.PESSOAL_SIOE_PUBLIC_API.Id)?.Key
        End Get
    End Property

    ' Cache thread-safe do token OAuth
    Private Shared _cachedToken As String = Nothing
    Private Shared _tokenExpiry As DateTime = DateTime.MinValue
    Private Shared ReadOnly _tokenLock As New Object()

    ''' <summary>
    ''' Obtém token de acesso Bearer com cache automático (thread-safe)
    ''' </summary>
    Private Shared Function GetAccessToken() As String
        ' The lock is held through the login call. Concurrent callers wait and reuse the one
        ' new token instead of each logging in.
        SyncLock _tokenLock
            ' Verificar se o token em cache ainda é válido
            If Not String.IsNullOrEmpty(_cachedToken) AndAlso Date.UtcNow < _tokenExpiry Then
                ' The expiry is kept in UTC, so this compares against UtcNow.
                Return _cachedToken
            End If

            ' Obter novo token
            Try
                Dim client As New RestClient(BASE_URL)
                client.Timeout = TIMEOUT_MS

                Dim request As New RestRequest("Auth/Login", Method.POST)
                request.AddHeader("accept", "application/json")
                request.AddHeader("applicationid", APP_ID)
                request.AddHeader("content-type", "application/json")
                request.AddHeader("origin", "https://www.sioe.dgaep.gov.pt")
                request.AddHeader("referer", "https://www.sioe.dgaep.gov.pt/")
                request.AddJsonBody(New SioeLoginRequest() With {
                    .auth_type = "public",
                    .auth_key = AUTH_KEY
                })

                Dim response As IRestResponse = client.Execute(request)

                ' A failed login leaves the cache unchanged, so the next call tries to log in
                ' again. Nothing means no token to every caller.
                If response Is Nothing OrElse response.StatusCode <> System.Net.HttpStatusCode.OK Then
                    Return Nothing
                End If

                Dim loginResponse = JsonConvert.DeserializeObject(Of SioeLoginResponse)(response.Content)
                If loginResponse Is Nothing OrElse String.IsNullOrEmpty(loginResponse.access_token) Then
                    Return Nothing
                End If

                ' Guardar em cache com expiração com margem de 5 minutos
                _cachedToken = loginResponse.access_token
                Dim expiryParsed As DateTime
                ' expires_in is parsed as a date-time, not a number of seconds. The token is
                ' dropped 5 minutes before that time.
                If DateTime.TryParse(loginResponse.expires_in, expiryParsed) Then
                    _tokenExpiry = expiryParsed.ToUniversalTime().AddMinutes(-5)
                Else
                    ' Fallback: expiração de 1 hora
                    _tokenExpiry = Date.UtcNow.AddHours(1)
                End If

                Return _cachedToken
            Catch
                ' Network and JSON errors end up as Nothing, just like a rejected login.
                Return Nothing
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Executa um POST autenticado na API SIOE com handling de 401
    ''' </summary>
    Private Shared Function PostAutenticado(resource As String, body As Object) As IRestResponse
        ' There are at most two attempts. Only a 401 on the first attempt causes a retry, and
        ' a 401 on the second is returned to the caller.
        For attempt As Integer = 1 To 2
            Dim token As String = GetAccessToken()
            If String.IsNullOrEmpty(token) Then
                Return Nothing
            End If

            Dim client As New RestClient(BASE_URL)
            client.Timeout = TIMEOUT_MS

            Dim request As New RestRequest(resource, Method.POST)
            request.AddHeader("accept", "application/json")
            request.AddHeader("applicationid", APP_ID)
            request.AddHeader("authorization", "Bearer " + token)
            request.AddHeader("content-type", "application/json")
            request.AddHeader("origin", "https://www.sioe.dgaep.gov.pt")
            request.AddHeader("referer", "https://www.sioe.dgaep.gov.pt/")
            request.AddJsonBody(body)

            Dim response As IRestResponse = client.Execute(request)

            If response IsNot Nothing AndAlso response.StatusCode = System.Net.HttpStatusCode.Unauthorized AndAlso attempt = 1 Then
                ' Token expirado ou revogado - limpar cache e repetir
                SyncLock _tokenLock
                    ' Clearing only the token is enough, because GetAccessToken logs in again
                    ' whenever the token is empty.
                    _cachedToken = Nothing
                End SyncLock
            Else
                Return response
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Pesquisa uma entidade pelo NIPC do pai e classId especificado
    ''' </summary>
    Private Shared Function GetEntity(parentNIPC As String, classId As Integer) As SioeEntityItem
        ' For example, "501 234-567" becomes "501234567". Input with no digits becomes empty
        ' and returns Nothing without a request.
        parentNIPC = NormalizarNIF(parentNIPC)

        If String.IsNullOrWhiteSpace(parentNIPC) Then
            Return Nothing
        End If

        ' The time is taken in UTC so the literal Z in the refDate format is accurate.
        Dim refDate As DateTime = DateTime.UtcNow

        Try
            Dim request As New SioeSearchRequest() With {
                .pagination = New SioeSearchPagination() With {
                    .pageNumber = 1,
                    .pageSize = 1,
                    .sortOrder = -1,
                    .sortField = "name"
                },
                .refDate = refDate.ToString("yyyy-MM-ddTHH:mm:ss.fffZ"),
                .universeTypeId = 1,
                .classId = classId,
                .nipc = parentNIPC
            }

            Dim response As IRestResponse = PostAutenticado("Entity/search", request)

            If response Is Nothing OrElse response.StatusCode <> System.Net.HttpStatusCode.OK Then
                Return Nothing
            End If

            Dim searchResponse = JsonConvert.DeserializeObject(Of SioeSearchResponse)(response.Content)

            If searchResponse Is Nothing OrElse searchResponse.items Is Nothing OrElse Not searchResponse.items.Any() Then
                Return Nothing
            End If

            Return searchResponse.items.First()
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Obtém entidade filha do tipo especificado (classId) de uma entidade pai
    ''' Usa Entity/children para circunscrever a busca à relação hierárquica
    ''' </summary>
    Private Shared Function GetChildEntity(parentEntity As SioeEntityItem, classId As Integer) As SioeEntityItem
        If parentEntity Is Nothing Then
            Return Nothing
        End If

        Try
            Dim request As New SioeChildrenRequest() With {
                .id = parentEntity.entityID,
                .sioeCode = parentEntity.sioeCode,
                .refDate = DateTime.UtcNow.ToString("yyyy-MM-dd"),
                .classID = classId,
                .pagination = New SioeChildrenPagination() With {
                    .pageNumber = 1,
                    .pageSize = 5,
                    .sortOrder = 0
                },
                .all = True
            }

            Dim response As IRestResponse = PostAutenticado("Entity/children", request)

            If response Is Nothing OrElse response.StatusCode <> System.Net.HttpStatusCode.OK Then
                Return Nothing
            End If

            Dim searchResponse = JsonConvert.DeserializeObject(Of SioeSearchResponse)(response.Content)

            If searchResponse Is Nothing OrElse searchResponse.items Is Nothing OrElse Not searchResponse.items.Any() Then
                Return Nothing
            End If

            ' Up to 5 children are requested, but only the first one is used.
            Return searchResponse.items.First()
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Normaliza o NIF mantendo apenas os dígitos
    ''' </summary>
    Public Shared Function NormalizarNIF(nif As String) As String
        ' Null or blank input gives "", never Nothing.
        If String.IsNullOrWhiteSpace(nif) Then
            Return ""
        End If
        Return New String(nif.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' Obtém o código SIOE de uma Sede (classId=1) pelo NIF
    ''' </summary>
    Public Shared Function GetCodigoSIOESede(parentNIPC As String) As String
        ' Returns Nothing when the NIF is blank, nothing is found, or any call fails.
        Dim entity = GetEntity(parentNIPC, 1)
        Return entity?.sioeCode
    End Function

    ''' <summary>
    ''' Obtém o código SIOE de uma Unidade Local (classId=3) pelo NIF da Sede
    ''' Faz search da Sede e depois filtra Unidades Locais da Sede (children com classId=3)
    ''' </summary>
    Public Shared Function GetCodigoSIOEUnidadeLocal(parentNIPC As String) As String
        ' This needs two authenticated calls. The children lookup uses the entityID and
        ' sioeCode from this result.
        Dim sedeEntity = GetEntity(parentNIPC, 1)
        If sedeEntity Is Nothing Then
            Return Nothing
        End If

        Dim unidadeLocal = GetChildEntity(sedeEntity, 3)
        Return unidadeLocal?.sioeCode
    End Function

End Class
