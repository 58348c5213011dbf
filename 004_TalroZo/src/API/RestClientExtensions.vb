Imports System.Runtime.CompilerServices
Imports RestSharp

''' <summary>
''' Runs a REST request and reads its JSON reply as T, for the clients of the portal and of the
''' other school services.
''' </summary>
Public Module RestClientExtensions

    ''' <summary>
    ''' Valid only on a 2xx reply; ResultObject is the reply read as T also when it is not (a
    ''' service may answer an error with its own envelope). The message of a failed call is the
    ''' transport error, or describeError of the reply when given, or the status and the body.
    ''' </summary>
    <Extension>
    Public Function TryExecuteRequest(Of T)(client As IRestClient, request As IRestRequest, describeError As Func(Of IRestResponse, String)) As ValidationResult(Of T)
        Dim response As IRestResponse(Of T)
        Try
            response = client.Execute(Of T)(request)
        Catch ex As Exception
            Return ValidationResult(Of T).NotValidResult(ex.Message, Nothing)
        End Try

        If response.ResponseStatus <> ResponseStatus.Completed Then
            Return ValidationResult(Of T).NotValidResult(If(response.ErrorMessage, response.ResponseStatus.ToString()), Nothing)
        End If
        If response.IsSuccessful Then
            Return ValidationResult(Of T).ValidResult(response.Data)
        End If

        Dim message As String = If(describeError IsNot Nothing, describeError(response), CInt(response.StatusCode) & " " & response.StatusDescription & ": " & response.Content)
        Return ValidationResult(Of T).NotValidResult(message, response.Data)
    End Function

End Module
