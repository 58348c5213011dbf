' Sends student, staff and timetable records to a remote REST API through RestSharp. Each public
' Export method loads records through a data class (UtilizadoresAlunos, Utilizadores or Horarios),
' then hands them to the private Implementation method for that kind. That method returns an Ok =
' False result with an empty message when there is nothing to send, and otherwise POSTs the list
' as JSON to the matching EndPoints path. Every request carries the headers from GetCommonHeaders
' and runs through ExecuteRequest on the one client built in the constructor.
Imports MilaLia.Core.Shared
Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb
Public Class ExportToSigeService

    ''' <summary>
    ''' Created once in the constructor and shared by every export call, so its base URL and timeout
    ''' apply to all requests.
    ''' </summary>
    Private _restClient As IRestClient
    Private _apiKey As String = ""

    ''' <summary>
    ''' Shared across all instances. The constructor copies it into the client's Timeout, so a
    ''' change reaches only clients built afterwards.
    ''' </summary>
    Private Shared _myTimeOutMiliSeconds As Integer = 100000 ' Custom value for timeout 100 seconds

    Sub New(baseUrl As String)
        ' Endpoint paths resolve against this base. For a baseUrl of "x" the client base becomes
        ' "x/inovarsigeapi/", and a baseUrl ending in "/" produces a double slash.
        _restClient = New RestClient(baseUrl & "/inovarsigeapi/")
        _restClient.Timeout = _myTimeOutMiliSeconds
    End Sub

    ''' <summary>
    ''' Relative paths POSTed by the three Implementation methods. As public shared fields they can
    ''' be reassigned, which changes the target of every later request.
    ''' </summary>
    Public Class EndPoints
        Public Shared EndPointAlunos As String = "/Utilizadores/ImportAlunos"
        Public Shared EndPointFuncionarios As String = "/Utilizadores/ImportDocentesEFuncionarios"
        Public Shared EndPointHorarios As String = "/Utilizadores/ImportHorarios"
    End Class

    Public Function ExportAlunos(anoLetivo As Integer, app As AppItem, idTurma As Integer) As ApiSigeResult(Of List(Of String))
        ' Turns the local class id into the external id that GetUtilizadores_AlunosDaTurma is
        ' given.
        Dim idExternoTurma = Turmas.BuildExternalID(app, idTurma)

        Dim result = New UtilizadoresAlunos().GetUtilizadores_AlunosDaTurma(anoLetivo,
                                                                         idExternoTurma,
                                                                         Nothing)
        Return ExportAlunosImplementation(result)

    End Function

    Public Function ExportAluno(anoLetivo As Integer, idsAlunos As List(Of Integer)) As ApiSigeResult(Of List(Of String))
        Dim result = New UtilizadoresAlunos().GetUtilizadores_Alunos(anoLetivo, idsAlunos, Nothing)
        Return ExportAlunosImplementation(result)
    End Function

    Private Function ExportAlunosImplementation(alunos As responseUtilizadores) As ApiSigeResult(Of List(Of String))

        ' A missing response, a missing list or an empty list all return Ok = False with an empty
        ' message, and no request is sent.
        If (alunos Is Nothing OrElse alunos.Utilizadores Is Nothing OrElse Not alunos.Utilizadores.Any()) Then
            Return New ApiSigeResult(Of List(Of String)) With {
                .Ok = False,
                .Message = ""}
        End If

        Dim request As IRestRequest = New RestRequest(EndPoints.EndPointAlunos, Method.POST).AddHeaders(GetCommonHeaders()).AddJsonBody(alunos.Utilizadores)
        ' ExecuteRequest returns Nothing on any status other than 200. Callers therefore get the
        ' deserialized body, Nothing, or the Ok = False result above.
        Return ExecuteRequest(Of ApiSigeResult(Of List(Of String)))(request)
    End Function

    Public Function ExportFuncionarios(anoLetivo As Integer, anoCivil As Integer) As ApiSigeResult(Of List(Of String))

        Dim users = New Utilizadores().GetUtilizadores_Docente_NaoDocente(anoLetivo, anoCivil, New List(Of Integer), "", "", Nothing)

        ' users.Utilizadores is read with no null check, so the lookup must return an object here.
        ' Only the inner list is checked later.
        Return ExportFuncionariosImplementation(users.Utilizadores)
    End Function

    Public Function ExportFuncionarios(anoLetivo As Integer, anoCivil As Integer, idsPessoalParaFiltrar As List(Of Integer)) As ApiSigeResult(Of List(Of String))

        Dim users = New Utilizadores().GetUtilizadores_Docente_NaoDocente(anoLetivo, anoCivil, idsPessoalParaFiltrar, "", "", Nothing)

        Return ExportFuncionariosImplementation(users.Utilizadores)
    End Function

    Public Function ExportFuncionario(anoLetivo As Integer, anoCivil As Integer, nif As String, docente As Boolean) As ApiSigeResult(Of List(Of String))
        ' docente True maps to "P" and False to "F". Together with nif, this value goes to the
        ' lookup along with an empty id list.
        Dim tipo = If(docente, "P", "F")
        Dim users = New Utilizadores().GetUtilizadores_Docente_NaoDocente(anoLetivo, anoCivil, New List(Of Integer), nif, tipo, Nothing)

        Return ExportFuncionariosImplementation(users.Utilizadores)
    End Function

    Private Function ExportFuncionariosImplementation(users As List(Of objUtilizador)) As ApiSigeResult(Of List(Of String))
        If (users Is Nothing OrElse Not users.Any()) Then
            Return New ApiSigeResult(Of List(Of String)) With {
                .Ok = False,
                .Message = ""}
        End If

        Dim request As IRestRequest = New RestRequest(EndPoints.EndPointFuncionarios, Method.POST).AddHeaders(GetCommonHeaders()).AddJsonBody(users)

        Return ExecuteRequest(Of ApiSigeResult(Of List(Of String)))(request)
    End Function


    Public Function ExportHorarioTurma(anoLetivo As Integer, app As AppItem, idTurma As Integer, diaBase As Date) As ApiSigeResult(Of List(Of String))
        Dim idExternoTurma = Turmas.BuildExternalID(app, idTurma)

        Dim result = New Horarios().GetHorariosByTurma(idExternoTurma, anoLetivo, diaBase, False, False, Nothing)

        ' result.Horarios is read with no null check. Only the list itself is tested for Nothing
        ' or emptiness afterwards.
        Return ExportHorariosImplementation(result.Horarios)
    End Function

    Public Function ExportHorarioAluno(anoLetivo As Integer, idAluno As Integer, diaBase As Date, alunoProfissional As Boolean, alunoRecorrente As Boolean) As ApiSigeResult(Of List(Of String))
        Dim result = New Horarios().GetHorariosByAluno(idAluno, alunoProfissional, alunoRecorrente, anoLetivo, diaBase, False, False, Nothing)

        Return ExportHorariosImplementation(result.Horarios)
    End Function

    Private Function ExportHorariosImplementation(horarios As List(Of objHorario)) As ApiSigeResult(Of List(Of String))
        If (horarios Is Nothing OrElse Not horarios.Any()) Then
            Return New ApiSigeResult(Of List(Of String)) With {
                .Ok = False,
                .Message = ""}
        End If

        Dim request As IRestRequest = New RestRequest(EndPoints.EndPointHorarios, Method.POST).AddHeaders(GetCommonHeaders()).AddJsonBody(horarios)
        Return ExecuteRequest(Of ApiSigeResult(Of List(Of String)))(request)
    End Function

    ''' <summary>
    ''' Wraps every outcome in ApiSigeResult. A thrown exception or a non-200 status gives Ok =
    ''' False, while a 200 puts the deserialized body in Value.
    ''' </summary>
    Private Function TryExecuteRequest(Of T As New)(request As IRestRequest) As ApiSigeResult(Of T)

        Dim response As IRestResponse(Of T) = Nothing
        Try
            response = _restClient.Execute(Of T)(request)
        Catch ex As Exception
            ' When Execute throws, response is never assigned, so it is Nothing here and
            ' HttpStatusCode comes out as 0.
            LogError(_restClient.BaseUrl, request, response)
            Return New ApiSigeResult(Of T) With {
                .Ok = False,
                .Message = "",
                .HttpStatusCode = If(response Is Nothing, 0, CInt(response.StatusCode))}

        End Try

        If (response IsNot Nothing AndAlso response.StatusCode = Net.HttpStatusCode.OK) Then
            Return New ApiSigeResult(Of T) With {
                .Ok = True,
                .Value = response.Data,
                .HttpStatusCode = response.StatusCode
            }
        End If

        LogError(_restClient.BaseUrl, request, response)
        Return New ApiSigeResult(Of T) With {
            .Ok = False,
            .Message = "",
            .HttpStatusCode = response.StatusCode
        }
    End Function

    Private Function ExecuteRequest(Of T As New)(request As IRestRequest) As T

        ' Exceptions from Execute are not caught here and propagate to the Export caller.
        Dim response As IRestResponse(Of T) = _restClient.Execute(Of T)(request)

        ' Only 200 counts as success. Other 2xx codes such as 201 or 204 fall through to the error
        ' path.
        If (response.StatusCode = Net.HttpStatusCode.OK) Then
            Return response.Data
        End If

        LogError(_restClient.BaseUrl, request, response)
        Return Nothing
    End Function

    Private Function GetCommonHeaders() As Dictionary(Of String, String)
        Dim headers = New Dictionary(Of String, String)

        ' The key is sent in a header whose name is "Bearer". Accept asks for JSON so the body can
        ' be deserialized into T.
        headers("Bearer") = GetApiKey()
        headers("Accept") = "application/json"

        Return headers
    End Function

    Private Function GetApiKey() As String
        If Not String.IsNullOrEmpty(_apiKey) Then
            Return _apiKey
        End If

        _apiKey = ""

        Return _apiKey
    End Function

    Private Function LogAndGetError(BaseUrl As Uri, request As IRestRequest, response As IRestResponse) As String

        Return ""
    End Function

    Private Sub LogError(BaseUrl As Uri, request As IRestRequest, response As IRestResponse)

    End Sub

End Class


End Namespace
