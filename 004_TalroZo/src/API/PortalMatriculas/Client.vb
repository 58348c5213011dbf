Imports System.Web
Imports TalroZo.API.PortalMatriculas.Models
Imports RestSharp

Namespace API.PortalMatriculas
    ''' <summary>
    ''' Builds the connection settings that each Client copies into its own fields once, in its
    ''' constructor.
    ''' </summary>
    Public Class Service
        Public Shared Function GetConfig() As Config
            Return New Config() With {
                .User = "portal_user",
                .BaseUrl = "https://www.portaldasmatriculas.edu.gov.pt/",
                .Pass = "<PASSWORD>",
                .KeyFoto = "<ACCESS_KEY>"
            }
        End Function
    End Class
    Public Class Client
        Private Const MsgGenericError As String = "Não foi possível realizar a importação."
        Public BaseUrl As String = ""
        Protected KeyFoto As String = ""
        Protected User As String = ""
        Protected Pass As String = ""
        ''' <summary>
        ''' Reads the configuration on every construction, so settings are fixed for the lifetime of
        ''' an instance.
        ''' </summary>
        Public Sub New()
            Dim ConfigBase As Config = Service.GetConfig()
            Me.BaseUrl = ConfigBase.BaseUrl
            Me.User = ConfigBase.User
            Me.Pass = ConfigBase.Pass
            Me.KeyFoto = ConfigBase.KeyFoto
        End Sub
        ''' <summary>
        ''' Returns a new dictionary on each call, so the request-specific headers added to one
        ''' request do not leak into the next.
        ''' </summary>
        Private Function GetCommonHeaders() As Dictionary(Of String, String)
            Dim headers As New Dictionary(Of String, String)
            headers.Add("Accept", "application/json")
            headers.Add("Content-Type", "application/json")
            ' Basic authentication: User and Pass are joined with a colon, encoded as UTF-8 and
            ' then as Base64.
            headers.Add("Authorization", "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(String.Format("{0}:{1}", User, Pass))))
            Return headers
        End Function
        Private Function GetProcessList(page As Integer, processType As String, anoLetivo As String, codEscola As String, nivelEnsino As Integer, modalidade As String, anoTipo As String) As ValidationResult(Of Root)
            ' Trims any trailing slash from BaseUrl before adding the fixed path, so a BaseUrl
            ' with or without a final slash yields the same address.
            Dim urlApi As String = Me.BaseUrl.TrimEnd("/"c) & "/AGSE_Matriculas_API/rest/MatriculasInfo/"
            Dim response As New ApiResponses(Of List(Of Processes)) With {.Data = New List(Of Processes)}
            Try
                Dim request As IRestRequest = New RestRequest("GetProcessList", Method.GET).AddHeaders(GetCommonHeaders())
                request.AddParameter("ProcessType", processType)
                request.AddParameter("AnoLetivo", anoLetivo)
                request.AddParameter("CodEscola", codEscola)
                request.AddParameter("NivelEnsino", nivelEnsino)
                ' Modalidade and AnoTipo are sent only when non-blank; every other filter is
                ' always included.
                If Not String.IsNullOrWhiteSpace(modalidade) Then request.AddParameter("Modalidade", modalidade)
                If Not String.IsNullOrWhiteSpace(anoTipo) Then request.AddParameter("AnoTipo", anoTipo)
                request.AddParameter("Page", page)

                ' RestSharp measures Timeout in milliseconds, so 1000000 allows roughly 16.7
                ' minutes per page.
                Dim client = New RestClient(urlApi) With {.Timeout = 1000000}
                Return client.TryExecuteRequest(Of Root)(request, Nothing)
            Catch ex As Exception
                Return ValidationResult(Of Root).NotValidResult(MsgGenericError, Nothing)
            End Try
        End Function
        ''' <summary>
        ''' Walks every page of the listing and merges them into one Processes object, collecting
        ''' the messages the portal returns along the way.
        ''' </summary>
        Public Function GetAll(dados As AnosParaImportacao, codEscola As String) As ValidationResult(Of Processes)
            Dim currentAnoLetivo As Integer = dados.AnoLetivo
            Dim currentProcessType = dados.ProcessType
            Dim currentNivelEnsino = dados.NivelEnsino
            Dim modalidade = dados.Modalidade
            Dim anoTipo = dados.AnoTipo

            ' For example, AnoLetivo 2023 becomes "2023/2024".
            Dim anoLective As String = $"{currentAnoLetivo}/{currentAnoLetivo + 1}"
            Dim HasMore As Boolean = True
            Dim page As Integer = 1
            ' TotalPages is read only from page 1; if page 1 has no processes or reports failure,
            ' it stays 1 and the loop stops after the first page.
            Dim TotalPages As Integer = 1
            Dim AllProcesses As Processes = Nothing
            Dim MsgFromPortal As New List(Of String)
            Try
                While HasMore
                    Dim processesResult = GetProcessList(page, currentProcessType, anoLective, codEscola, currentNivelEnsino, modalidade, anoTipo)
                    ' A failed request ends the whole import and discards pages already merged, so
                    ' the result is invalid even if earlier pages succeeded.
                    If Not processesResult.IsValid Then
                        MsgFromPortal.Add(processesResult.Message)
                        HasMore = False
                        AllProcesses = Nothing
                        Exit While
                    End If
                    If processesResult.ResultObject IsNot Nothing Then
                        If processesResult.ResultObject.Result Then
                            If processesResult.ResultObject.Processes IsNot Nothing Then
                                Dim processes = processesResult.ResultObject.Processes
                                If AllProcesses Is Nothing Then
                                    AllProcesses = processes
                                Else
                                    ' Later pages are merged into the object obtained from page 1
                                    ' through Join.
                                    AllProcesses.Join(processes)
                                End If
                                If page = 1 Then
                                    TotalPages = processes.TotalPages
                                End If
                            End If
                        Else
                            ' A page the portal marks as failed only records its StatusDesc;
                            ' paging still continues to the following pages.
                            MsgFromPortal.Add(processesResult.ResultObject.StatusDesc)
                        End If
                    End If
                    ' With TotalPages 3, the loop fetches page 1 (3 > 1), then page 2 (3 > 2),
                    ' then page 3, where 3 > 3 is false and the loop ends.
                    HasMore = TotalPages > page
                    If HasMore Then
                        page += 1
                    End If
                End While
                Dim listMsgFinal As New List(Of String)
                ' When any portal message exists, it is prefixed with the generic error and a
                ' heading line.
                If MsgFromPortal.Any Then
                    listMsgFinal.Add(MsgGenericError)
                    listMsgFinal.Add(Environment.NewLine & "Informação do portal das matrículas:")
                    listMsgFinal.AddRange(MsgFromPortal)
                End If
                ' A result with some processes is valid even when messages were collected, so
                ' callers can receive partial data together with the portal's messages.
                If AllProcesses IsNot Nothing Then
                    Return ValidationResult(Of Processes).ValidResult(AllProcesses, String.Join(Environment.NewLine, listMsgFinal))
                Else
                    Return ValidationResult(Of Processes).NotValidResult(String.Join(Environment.NewLine, listMsgFinal), Nothing)
                End If
            Catch ex As Exception
                MsgFromPortal.Add(MsgGenericError)
                MsgFromPortal.Add(ex.ToString())
                Return ValidationResult(Of Processes).NotValidResult(String.Join(Environment.NewLine, MsgFromPortal), Nothing)
            End Try
        End Function
        ''' <summary>
        ''' Fetches one photo using a URL that already carries its Id in the query string.
        ''' </summary>
        Public Function GetFoto(urlFoto As String) As ValidationResult(Of Foto)
            ' A blank URL is rejected with an empty message and no request is made.
            If String.IsNullOrWhiteSpace(urlFoto) Then Return ValidationResult(Of Foto).NotValidResult("", Nothing)
            Dim fotoObtida As Foto = Nothing
            Dim ListMsg As New List(Of String)
            Try
                Dim uriFoto = New Uri(urlFoto)
                Dim baseRequestUri = uriFoto.GetLeftPart(UriPartial.Authority) & If((uriFoto.Segments Is Nothing), "", String.Concat(uriFoto.Segments))
                baseRequestUri = baseRequestUri.TrimEnd("/"c)

                Dim parametros = HttpUtility.ParseQueryString(uriFoto.Query)
                ' If the query has no Id, the collection returns Nothing for that key.
                Dim Id = parametros("Id")
                Dim client = New RestClient(baseRequestUri)
                Dim request As New RestRequest(Method.GET)
                request.AddHeaders(GetCommonHeaders())
                request.AddParameter("Id", Id)
                ' Besides the Basic credentials, the photo endpoint receives KeyFoto as the
                ' AccessKey parameter.
                request.AddParameter("AccessKey", KeyFoto)
                Dim Json As New ApiResponses(Of Foto)
                Json.Data = Nothing

                Dim result = client.TryExecuteRequest(Of Foto)(request, Nothing)
                If result.IsValid Then
                    If result.ResultObject IsNot Nothing Then
                        ' Success requires a response without isError and with a non-null Photo; a
                        ' response with neither an error nor a photo leaves the result invalid
                        ' with an empty message.
                        If Not result.ResultObject.isError Then
                            If result.ResultObject.Photo IsNot Nothing Then
                                fotoObtida = result.ResultObject
                            End If
                        Else
                            ListMsg.Add(result.ResultObject.ErrorMsg)
                        End If
                    End If
                Else
                    ListMsg.Add(result.Message)
                End If

                If fotoObtida IsNot Nothing Then
                    Return ValidationResult(Of Foto).ValidResult(fotoObtida, String.Join(Environment.NewLine, ListMsg))
                Else
                    Return ValidationResult(Of Foto).NotValidResult(String.Join(Environment.NewLine, ListMsg), Nothing)
                End If
            Catch ex As Exception
                Return ValidationResult(Of Foto).NotValidResult(MsgGenericError, Nothing)
            End Try
        End Function
    End Class
End Namespace
