' Sends push notifications to a remote message hub as JSON POST requests through RestSharp. The
' single-push overload wraps its argument in a one-item list and passes it to the list overload.
' That overload posts each Push with one shared client and returns without waiting for any
' response.
Imports RestSharp

Namespace GLOBAL_.Mensagens
Public Class GalmelioProfessorNotificationService
    Private Const BASEURL = "https://dev.notifications.example/messagehub/"
    Private Const NOTIFY_METHOD_URI = "api/app/"

    Public Sub SendAsync(push As Push)
        SendAsync(New List(Of Push) From {push})
    End Sub

    Public Sub SendAsync(pushes As List(Of Push))

        Try
            Dim client = New RestClient(BASEURL)
            ' An empty list sends nothing. Each push becomes its own request, so three pushes mean
            ' three POSTs to the same endpoint.
            For Each push In pushes
                Dim uri = NOTIFY_METHOD_URI
                Dim request = New RestRequest(uri, Method.POST)

                request.RequestFormat = DataFormat.Json
                request.AddBody(push)

                ' The returned task is not awaited, so the loop moves on at once and the caller
                ' never sees the response.
                client.ExecuteTaskAsync(request)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Holds the fields of one notification, which AddBody sends as the JSON request body.
    ''' </summary>
    Public Class Push
        Public Property UID As String
        Public Property Title As String
        Public Property Body As String
        Public Property ClientUID As String
        Public Property Receiver As String
        Public Property Sender As String

        Public Sub New(uid As String, title As String, body As String, clientUID As String, receiver As String, sender As String)
            Me.UID = uid
            Me.Title = title
            Me.Body = body
            Me.ClientUID = clientUID
            Me.Receiver = receiver
            Me.Sender = sender
        End Sub
    End Class
End Class
End Namespace
