' Sends HTTP requests marked as JSON, using the caller's default credentials and the system proxy.
' A shared builder sets up every request. The GET method returns the whole response body as text.
' The POST method writes the given string as the body, then reads the response without returning
' it.
Imports System.Net
Imports System.IO

Public Class ApiHelper

    Private Shared Function GetRequest(ByVal url As String) As WebRequest
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)

        request.UseDefaultCredentials = True
        request.Proxy = WebRequest.GetSystemWebProxy
        request.ContentType = "application/json"
        request.Accept = "application/json"

        Return request
    End Function

    Public Shared Function GetResponse(ByVal url As String) As String
        Dim request As WebRequest = GetRequest(url)
        request.Method = "GET"

        Using response As WebResponse = request.GetResponse()
            Using dataStream As Stream = response.GetResponseStream()
                Using reader = New StreamReader(dataStream)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Using
    End Function

    Public Shared Sub PostResponse(ByVal url As String, ByVal j As String)
        Dim request As WebRequest = GetRequest(url)
        request.Method = "POST"

        Using dataStream As Stream = request.GetRequestStream()
            Using writer = New StreamWriter(dataStream)
                writer.Write(j)
                writer.Flush()
            End Using
        End Using

        ' Calling GetResponse is what completes the POST; a non-success status surfaces as a
        ' WebException from this call, and the body read below is not passed back to the caller.
        Using response As WebResponse = request.GetResponse()
            Using dataStream As Stream = response.GetResponseStream()
                Using reader = New StreamReader(dataStream)
                    Dim responseFromServer As String = reader.ReadToEnd()
                End Using
            End Using
        End Using
    End Sub
End Class
