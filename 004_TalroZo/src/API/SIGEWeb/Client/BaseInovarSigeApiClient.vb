Imports MilaLia.Core
Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb.Client
    ''' <summary>
    ''' The base of the SIGE API clients: the API lives under "inovarsigeapi" of the SIGE address
    ''' set in the school configuration (Configuracao.URLSige), like ExportToSigeService's; every
    ''' request carries the common headers and its reply is read as an ApiSigeResult.
    ''' </summary>
    Public MustInherit Class BaseInovarSigeApiClient

        Private Const TimeOutMiliSeconds As Integer = 100000

        Protected ReadOnly BaseUrl As String

        Protected Sub New()
            Dim url As String = ""
            Dim sql As String = "SELECT " & InovarDal.DALENSINOBASICO.Configuracao.URLSigeColumn.QualifiedName & " " &
                                "FROM " & InovarDal.DALENSINOBASICO.Tables.Configuracao & " " &
                                "GROUP BY " & InovarDal.DALENSINOBASICO.Configuracao.URLSigeColumn.QualifiedName
            For Each r As DataRow In MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EBasico, sql, MilaLia.Core.SQL.EmptyParam).Rows
                If Not String.IsNullOrWhiteSpace(r("URLSige").ToString()) Then url = Trim(r("URLSige").ToString()) : Exit For
            Next
            If url = "" Then Throw New InvalidOperationException("Não existe ligação ao SIGE")
            BaseUrl = url.TrimEnd("/"c) & "/inovarsigeapi/"
        End Sub

        Protected Function GetCommonHeaders() As Dictionary(Of String, String)
            Dim headers = New Dictionary(Of String, String)
            headers("Bearer") = ""
            headers("Accept") = "application/json"
            Return headers
        End Function

        ''' <summary>
        ''' Ok with the reply read as T on HTTP 200; otherwise Ok False with the error or the body
        ''' of the reply as the message, and its status.
        ''' </summary>
        Protected Function TryMakeRequest(Of T)(request As IRestRequest, endpoint As String, timeOut As Integer?) As ApiSigeResult(Of T)
            Dim response As IRestResponse(Of T)
            Try
                response = Execute(request, endpoint, timeOut, Function(c, r) c.Execute(Of T)(r))
            Catch ex As Exception
                Return ApiSigeResult(Of T).FromError(ex.Message)
            End Try
            If response.StatusCode = Net.HttpStatusCode.OK Then
                Return New ApiSigeResult(Of T) With {.Ok = True, .Message = "", .Value = response.Data, .HttpStatusCode = CInt(response.StatusCode)}
            End If
            Return New ApiSigeResult(Of T) With {.Ok = False, .Message = ErrorOf(response), .HttpStatusCode = CInt(response.StatusCode)}
        End Function

        Protected Function TryMakeRequest(request As IRestRequest, endpoint As String, timeOut As Integer?) As ApiSigeResult
            Dim res = TryMakeRequest(Of Object)(request, endpoint, timeOut)
            Return New ApiSigeResult(res.Ok, res.Message) With {.HttpStatusCode = res.HttpStatusCode}
        End Function

        ''' <summary>
        ''' The bytes of the reply on HTTP 200, otherwise Nothing.
        ''' </summary>
        Protected Function TryMakeRequestFile(request As IRestRequest, endpoint As String, timeOut As Integer?) As Byte()
            Try
                Dim response = Execute(request, endpoint, timeOut, Function(c, r) c.Execute(r))
                Return If(response.StatusCode = Net.HttpStatusCode.OK, response.RawBytes, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function Execute(Of R As IRestResponse)(request As IRestRequest, endpoint As String, timeOut As Integer?, run As Func(Of IRestClient, IRestRequest, R)) As R
            Dim client As IRestClient = New RestClient(endpoint) With {.Timeout = If(timeOut, TimeOutMiliSeconds)}
            request.AddHeaders(GetCommonHeaders())
            Return run(client, request)
        End Function

        Private Shared Function ErrorOf(response As IRestResponse) As String
            If response.ResponseStatus <> ResponseStatus.Completed Then Return If(response.ErrorMessage, response.ResponseStatus.ToString())
            Return CInt(response.StatusCode) & " " & response.StatusDescription & ": " & response.Content
        End Function

    End Class
End Namespace
