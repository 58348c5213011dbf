' Wraps the app-user endpoints of the SIGE web API: user lookup, accounts, movements, accesses,
' balance and document download. Most methods build a RestSharp request relative to the Endpoint
' set in the constructor and pass it to the inherited TryMakeRequest or TryMakeRequestFile. The
' two V2 lookups first resolve identifiers through other services. They then send the request
' through their own RestClient with the common headers and turn the reply's validity into an error
' or the inner result. Some endpoints reply with an ApiSigeResult envelope of their own, which
' those methods unwrap through .Value.
Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb.Client
    Public Class UtilizadoresApp
        Inherits BaseInovarSigeApiClient

        Private Const BaseEndpoint As String = "/UtilizadoresApp/"
        ''' <summary>
        ''' Absolute base address shared by the methods that go through TryMakeRequest. It is set
        ''' once in the constructor from the same expression the V2 methods use for their local
        ''' siglinktm.
        ''' </summary>
        Private ReadOnly Endpoint As Object

        Public Sub New()
            MyBase.New()

            Endpoint = BaseUrl.TrimEnd("/"c) + BaseEndpoint
        End Sub

        Public Function TryGetDadosUsers(idsAlunos As List(Of Int32)) As ApiSigeResult(Of List(Of ApiSigeAppUserInfo))
            ' A null or empty list returns an error with an empty message, before any network call
            ' is made.
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then
                Return ApiSigeResult(Of List(Of ApiSigeAppUserInfo)).FromError("")
            End If

            ' Ids are sent as distinct strings, so [5, 5, 7] posts ["5", "7"].
            Dim strAlunos As List(Of String) = idsAlunos.Select(Function(x) x.ToString()).Distinct().ToList()
            Dim request As IRestRequest = New RestSharp.RestRequest("GetUsersInfo", RestSharp.Method.POST)
            request.AddJsonBody(strAlunos)

            ' The response body is itself an ApiSigeResult, so it is requested as the payload
            ' type, and the inner result is returned through .Value of the outer one.
            Return TryMakeRequest(Of ApiSigeResult(Of List(Of ApiSigeAppUserInfo)))(request, Endpoint, Nothing).Value
        End Function

        Public Function TryGetUtilizadorContas(utilizadorId As Int64) As ApiSigeResult(Of List(Of ApiSigeUtilizadorConta))
            Dim request As IRestRequest = New RestSharp.RestRequest("GetUtilizadorContas", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())

            Return TryMakeRequest(Of ApiSigeResult(Of List(Of ApiSigeUtilizadorConta)))(request, Endpoint, Nothing).Value
        End Function

        Public Function TryGetMovimentos(utilizadorId As Int64, tipoConta As Int32, linesPerPage As Int32, page As Int32) As ApiSigeResult(Of List(Of ApiSigeMovimento))
            Dim request As IRestRequest = New RestSharp.RestRequest("GetMovimentos", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddQueryParameter("tipoConta", tipoConta.ToString())
            ' Paging values pass through unchanged; nothing here bounds linesPerPage or page.
            request.AddQueryParameter("linesPerPage", linesPerPage.ToString())
            request.AddQueryParameter("page", page.ToString())

            Return TryMakeRequest(Of List(Of ApiSigeMovimento))(request, Endpoint, Nothing)
        End Function

        Public Function TryGetDetalhesMovimento(documentoId As Int64) As ApiSigeResult(Of List(Of ApiSigeMovimentoDetalhe))
            Dim request As IRestRequest = New RestSharp.RestRequest("GetDetalhesMovimento", RestSharp.Method.GET)
            request.AddQueryParameter("documentoID", documentoId.ToString())

            Return TryMakeRequest(Of List(Of ApiSigeMovimentoDetalhe))(request, Endpoint, Nothing)
        End Function

        Public Function TryDownloadDocumento(utilizadorId As Int64, documentoId As Int64, templateName As String) As Byte()
            Dim request As IRestRequest = New RestSharp.RestRequest("DownloadDocumento", RestSharp.Method.GET)
            ' This endpoint names its parameters userId and documentId, not the utilizadorID and
            ' documentoID used by the other methods in this class.
            request.AddQueryParameter("userId", utilizadorId.ToString())
            request.AddQueryParameter("documentId", documentoId.ToString())
            request.AddQueryParameter("templateName", templateName)

            ' Returns the raw response bytes from TryMakeRequestFile instead of a result wrapper.
            Return TryMakeRequestFile(request, Endpoint, Nothing)
        End Function

        Public Function TryGetAcessos(utilizadorId As Int64, linesPerPage As Int32, page As Int32) As ApiSigeResult(Of List(Of ApiSigeAcessos))
            Dim request As IRestRequest = New RestSharp.RestRequest("GetAcessos", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())
            request.AddQueryParameter("linesPerPage", linesPerPage.ToString())
            request.AddQueryParameter("page", page.ToString())

            Return TryMakeRequest(Of List(Of ApiSigeAcessos))(request, Endpoint, Nothing)
        End Function

        Public Function TryGetSaldoNormal(utilizadorId As Int64) As ApiSigeResult(Of Decimal?)
            Dim request As IRestRequest = New RestSharp.RestRequest("GetSaldoNormal", RestSharp.Method.GET)
            request.AddQueryParameter("utilizadorID", utilizadorId.ToString())

            ' The nullable Decimal lets the payload carry no balance at all, which is distinct
            ' from a balance of zero.
            Return TryMakeRequest(Of Decimal?)(request, Endpoint, Nothing)
        End Function


        Public Function TryGetDadosUsersByExternalIDProcessoNif(idsAlunos As List(Of Int32)) As ApiSigeResult(Of List(Of ApiSigeAppUserInfo))
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then
                Return ApiSigeResult(Of List(Of ApiSigeAppUserInfo)).FromError("")
            End If

            Dim strAlunos = New List(Of AlunosInovarInfo)()
            ' Maps each student id to a pair. The dictionary key becomes ExternalID, Item1 becomes
            ' NIF and Item2 becomes Processo in the list that is posted.
            Dim hashdictionary As Dictionary(Of Int32, Tuple(Of String, Int32)) = TalroZo.GLOBAL_.AlunoService.HashNifsProcessos(idsAlunos)

            ' When the lookup yields Nothing or no entries, strAlunos stays empty and an empty
            ' JSON array is still posted.
            If hashdictionary IsNot Nothing AndAlso hashdictionary.Any() Then
                strAlunos = hashdictionary.Select(Function(x) New AlunosInovarInfo() With {.ExternalID = x.Key, .NIF = x.Value.Item1, .Processo = x.Value.Item2}).ToList()
            End If

            ' Same address as Endpoint, rebuilt here because this method executes its own
            ' RestClient instead of calling TryMakeRequest.
            Dim siglinktm = BaseUrl.TrimEnd("/"c) + BaseEndpoint
            Try
                ' The headers from GetCommonHeaders are attached by hand to this request, which
                ' goes straight to a new RestClient.
                Dim restRequest As IRestRequest = New RestSharp.RestRequest("GetUsersInfoV2", RestSharp.Method.POST) _
                .AddHeaders(Me.GetCommonHeaders()) _
                .AddJsonBody(strAlunos)

                Dim restClient As IRestClient = New RestSharp.RestClient(siglinktm)
                Dim validationResult = restClient.TryExecuteRequest(Of ApiSigeResult(Of List(Of ApiSigeAppUserInfo)))(restRequest, Nothing)

                ' A missing reply, or one without a ResultObject, is reported as a failure to
                ' communicate with the server.
                If validationResult Is Nothing OrElse validationResult.ResultObject Is Nothing Then
                    Return ApiSigeResult(Of List(Of ApiSigeAppUserInfo)).FromError("Não foi possível comunicar com o InovarSige")
                End If

                ' A reply the server marks as invalid returns its own Message as the error text.
                If Not validationResult.IsValid Then
                    Return ApiSigeResult(Of List(Of ApiSigeAppUserInfo)).FromError(validationResult.Message)
                End If

                Return validationResult.ResultObject
            Catch ex As Exception
                ' Any exception is caught, and its full ToString text, stack trace included, is
                ' appended to the error message.
                Return ApiSigeResult(Of List(Of ApiSigeAppUserInfo)).FromError("Não foi possível comunicar com o InovarSige:" + ex.ToString())
            End Try
        End Function


        Public Function TryGetDadosUsersByExternalID_Docente(idProf As Int32) As ApiSigeResult(Of ApiSigeAppUserInfo)
            ' An id of 0 is rejected with an empty message before the NIF lookup runs.
            If idProf = 0 Then
                Return ApiSigeResult(Of ApiSigeAppUserInfo).FromError("")
            End If

            Dim NifProfessor = TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(idProf)

            If String.IsNullOrWhiteSpace(NifProfessor) Then
                Return ApiSigeResult(Of ApiSigeAppUserInfo).FromError("")
            End If

            Dim siglinktm = BaseUrl.TrimEnd("/"c) + BaseEndpoint
            Try
                ' The professor's NIF, not idProf, is what goes out as the externalId query
                ' parameter.
                Dim restRequest As IRestRequest = New RestSharp.RestRequest("GetUserInfoV2_Docente", RestSharp.Method.GET) _
                .AddHeaders(Me.GetCommonHeaders()) _
                .AddQueryParameter("externalId", NifProfessor)

                Dim restClient As IRestClient = New RestSharp.RestClient(siglinktm)
                Dim validationResult = restClient.TryExecuteRequest(Of ApiSigeResult(Of ApiSigeAppUserInfo))(restRequest, Nothing)

                If validationResult Is Nothing Then
                    Return ApiSigeResult(Of ApiSigeAppUserInfo).FromError("Não foi possível comunicar com o InovarSige")
                End If

                If Not validationResult.IsValid Then
                    Return ApiSigeResult(Of ApiSigeAppUserInfo).FromError(validationResult.Message)
                End If

                Return validationResult.ResultObject
            Catch ex As Exception
                Return ApiSigeResult(Of ApiSigeAppUserInfo).FromError("Não foi possível comunicar com o InovarSige:" + ex.ToString())
            End Try
        End Function
    End Class
End Namespace
