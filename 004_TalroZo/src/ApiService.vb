' Talks through RestSharp to two kinds of HTTP endpoints: a central backoffice that lists the
' schools registered for the Pessoal app, and each school's own server, which receives transferred
' staff processes or requests for them. Both search calls go through ExecuteBackofficeSearch,
' which posts a SearchInfoEscolaTransf to /api/appurl/{endpoint}. The send calls derive their base
' address with GetUrlEnvio from a school URL, such as one returned by the search. Every request
' carries an apikey header read from the credential manager. Replies become (success,
' payload-or-message) tuples, and BuildHttpErrorMessage supplies the text for transport or status
' failures.
Imports Newtonsoft.Json
Imports RestSharp
Imports ServiceStack.Text
Imports ServiceStack

Public Class ApiService
    Private Shared _BaseURLBackoffice As String = "https://helpdesk.example"
    ''' <summary>
    ''' The key is looked up on every access rather than cached, and the null-conditional yields
    ''' Nothing when no key is stored.
    ''' </summary>
    Public Shared ReadOnly Property ApiKeyPessoal As String
        Get
            Return i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.PESSOAL_TRANSF_API.Id)?.Key
        End Get
    End Property

    Private Shared ReadOnly Property _ApiKeyBackoffice As String
        Get
            Return i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.STUDENTSENDER_APOIO_API.Id)?.Key
        End Get
    End Property

    ''' <summary>
    ''' Item1 is True only when the backoffice answered 200 and returned at least one school; in
    ''' every other case Item2 still carries an empty Data list plus a message, so callers can
    ''' iterate Data without a null check.
    ''' </summary>
    Public Shared Function GetEscolasParaTransferencia(CodMisi As String, NomeEscola As String) As Tuple(Of Boolean, ApiModels.ResultEscolaTransf)
        Dim resp = ExecuteBackofficeSearch(CodMisi, NomeEscola, "search")

        If resp.StatusCode = Net.HttpStatusCode.OK Then
            Dim r As ApiModels.ResultEscolaTransf = resp.Content.FromJson(Of ApiModels.ResultEscolaTransf)
            If r Is Nothing OrElse r.Data Is Nothing OrElse r.Data.Count = 0 Then
                Dim f As New ApiModels.ResultEscolaTransf
                f.Message = "Não foram encontradas escolas"
                f.Data = New List(Of ApiModels.ResultEscolaTransf.SchoolData)
                Return Tuple.Create(False, f)
            Else
                Return Tuple.Create(True, r)
            End If
        Else
            Dim f As New ApiModels.ResultEscolaTransf
            f.Message = BuildHttpErrorMessage(resp)
            f.Data = New List(Of ApiModels.ResultEscolaTransf.SchoolData)
            Return Tuple.Create(False, f)
        End If
    End Function

    ''' <summary>
    ''' HTTP failures and empty results both come back as an empty dictionary, so a caller cannot
    ''' tell them apart.
    ''' </summary>
    Public Shared Function GetAllEscolas() As Dictionary(Of String, String)
        Dim resp = ExecuteBackofficeSearch("", "", "getall")

        If resp.StatusCode = Net.HttpStatusCode.OK Then
            Dim r As ApiModels.ResultEscolaTransf = resp.Content.FromJson(Of ApiModels.ResultEscolaTransf)
            If r Is Nothing OrElse r.Data Is Nothing OrElse r.Data.Count = 0 Then
                Return New Dictionary(Of String, String)
            Else
                ' Duplicate CodMISI entries collapse to the first entry's NIF; for example, (A,
                ' nif1) and (A, nif2) give {A: nif1}.
                Return r.Data.GroupBy(Function(x) x.CodMISI).ToDictionary(Function(x) x.Key, Function(y) y.First.NIF)
            End If
        Else
            Return New Dictionary(Of String, String)

        End If

    End Function

    ''' <summary>
    ''' Sends the file as a multipart upload next to a "json" form field that holds the metadata;
    ''' Dados is left unset, so the bytes are not also embedded in the JSON.
    ''' </summary>
    Public Shared Function EnviarProcesso(URLEscolaEnvio As String, CodigoMISIOrigem As String, NomeEscolaMISIOrigem As String, NomeFuncionario As String, Observacoes As String, Ficheiro As Byte()) As Tuple(Of Boolean, String)
        Dim url As String = GetUrlEnvio(URLEscolaEnvio)

        Dim pt As New ApiModels.ProcessTransfData
        pt.CodMISI = CodigoMISIOrigem
        pt.SchoolName = NomeEscolaMISIOrigem
        pt.Funcionario = NomeFuncionario
        pt.Observacaoes = Observacoes

        Dim r As New RestClient(url)
        Dim req As New RestRequest("/api/SaveTransfPessoal", Method.POST)
        req.AddHeader("apikey", ApiKeyPessoal)
        req.AddParameter("json", JsonConvert.SerializeObject(pt))
        req.AddFileBytes("NomeFicheiro", Ficheiro, "nomeFicheiro.zip", "application/x-gzip")
        Dim resp = r.Execute(req)


        Return ParseApiResponse(resp, "Não foi possivel enviar o processo")
    End Function

    ''' <summary>
    ''' Uses the same target resolution and auth as EnviarProcesso but sends no file: it only posts
    ''' the requester's NIF and text to the school's request endpoint.
    ''' </summary>
    Public Shared Function PedirProcesso(URLEscolaEnvio As String, CodigoMISIOrigem As String, NomeEscolaMISIOrigem As String, nif As String, texto As String) As Tuple(Of Boolean, String)
        Dim url As String = GetUrlEnvio(URLEscolaEnvio)

        Dim pt As New ApiModels.ProcessPedidoTransfData
        pt.CodMISI = CodigoMISIOrigem
        pt.SchoolName = NomeEscolaMISIOrigem
        pt.NIF = nif
        pt.Texto = texto

        Dim r As New RestClient(url)
        Dim req As New RestRequest("/api/SavePedidoTransfPessoal", Method.POST)
        req.AddHeader("apikey", ApiKeyPessoal)
        req.AddParameter("json", JsonConvert.SerializeObject(pt))

        Dim resp = r.Execute(req)

        Return ParseApiResponse(resp, "Não foi possivel efetuar o pedido do processo")
    End Function

    ''' <summary>
    ''' Embeds the file bytes in the JSON body through Dados instead of a multipart part, and strips
    ''' /inicial.wgx directly, so it has none of GetUrlEnvio's fallback for an empty URL.
    ''' </summary>
    Public Shared Function EnviarProcesso_old(URLEscolaEnvio As String, CodigoMISIOrigem As String, NomeEscolaMISIOrigem As String, NomeFuncionario As String, Observacoes As String, Ficheiro As Byte()) As Tuple(Of Boolean, String)
        'Remover de URLEscolaEnvio o /Inicial.wgx
        Dim url As String = Replace(URLEscolaEnvio.ToLower, "/inicial.wgx", "")

        Dim pt As New ApiModels.ProcessTransfData
        pt.CodMISI = CodigoMISIOrigem
        pt.SchoolName = NomeEscolaMISIOrigem
        pt.Funcionario = NomeFuncionario
        pt.Observacaoes = Observacoes
        pt.Dados = Ficheiro

        Dim r As New RestClient(url)
        Dim req As New RestRequest("/api/SaveTransfPessoal", Method.POST)
        req.AddHeader("apikey", ApiKeyPessoal)
        req.AddJsonBody(pt)
        Dim resp = r.Execute(req)


        Return ParseApiResponse(resp, "Não foi possivel enviar o processo")
    End Function

    Private Shared Function BuildHttpErrorMessage(response As IRestResponse) As String
        ' VB's Trim treats Nothing as empty, so a missing ErrorMessage falls back to the status
        ' code and description.
        Dim msg As String = If(Trim(response.ErrorMessage) = "", response.StatusCode & " - " & response.StatusDescription, response.ErrorMessage)
        ' The raw body is appended on a new line so that server-side error details reach the
        ' message.
        Return msg & If(response.Content IsNot Nothing, vbCrLf & response.Content.ToString, "")
    End Function

    Private Shared Function ParseApiResponse(response As RestSharp.IRestResponse, defaultFailMessage As String) As Tuple(Of Boolean, String)

        ' A 200 only means the call got through; the body's own OK flag decides success, so Item1
        ' can be False with the server's Message.
        If response.StatusCode = Net.HttpStatusCode.OK Then
            Dim resp As ApiResponse = response.Content.FromJson(Of ApiResponse)
            ' A body that does not parse as ApiResponse maps to the caller's default message.
            If resp Is Nothing Then
                Return Tuple.Create(False, defaultFailMessage)
            Else
                Return Tuple.Create(resp.OK, resp.Message)
            End If
        Else
            Return Tuple.Create(False, BuildHttpErrorMessage(response))
        End If
    End Function

    Private Shared Function ExecuteBackofficeSearch(codMisi As String, nomeEscola As String, endpoint As String) As RestSharp.IRestResponse
        Dim a As New ApiModels.SearchInfoEscolaTransf
        a.codMISI = codMisi
        a.schoolName = nomeEscola
        ' Searches are scoped to the Pessoal app only.
        a.apps = {ApiModels.Apps.Pessoal}.ToList()

        Dim r As New RestClient(_BaseURLBackoffice)
        Dim req As New RestRequest($"/api/appurl/{endpoint}", Method.POST)
        req.AddHeader("apikey", _ApiKeyBackoffice)
        req.AddJsonBody(a)
        Return r.Execute(req)
    End Function

    Private Shared Function GetUrlEnvio(urlEscolaEnvio As String) As String
        'Remover de URLEscolaEnvio o /Inicial.wgx

        If Not String.IsNullOrEmpty(urlEscolaEnvio) Then
            urlEscolaEnvio = urlEscolaEnvio.ToLower
        Else
            ' A Nothing or empty URL falls back to a fixed local address, which after stripping
            ' leaves only scheme, host and port.
            urlEscolaEnvio = "http://localhost:1241/Inicial.wgx".ToLower
        End If

        Return Replace(urlEscolaEnvio, "/inicial.wgx", "")
    End Function
End Class
