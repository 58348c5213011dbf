' Sends a push notification by posting a Push object as JSON, with an API key header, to a fixed
' notify endpoint through RestSharp. Push carries the payload. Send reports the outcome as a
' Boolean instead of throwing.
Imports Newtonsoft.Json
Imports RestSharp

Public Class PushNotificationService

    Private Const BASEURL As String = "https://push.example/appmagic/"
    Private Const API_KEY_NAME As String = "apikey"
    Private Const API_KEY_VALUE As String = "YOUR_API_KEY"
    Private Const NOTIFY_METHOD_URI As String = "api/magichub/message/notify/"

    ''' <summary>
    ''' Request payload; Send hands it to AddBody with the JSON format, so these public properties
    ''' form the body.
    ''' </summary>
    Public Class Push
        Public Sub New(uid As String, title As String, body As String, clientUID As String, receiver As String)
            Me.UID = uid
            Me.Title = title
            Me.Body = body
            Me.ClientUID = clientUID
            Me.Receiver = receiver
        End Sub
        ''' <summary>
        ''' Same as the first constructor but also sets Processo; the first leaves it at 0.
        ''' </summary>
        Public Sub New(uid As String, title As String, body As String, clientUID As String, receiver As String, processo As Integer)
            Me.UID = uid
            Me.Title = title
            Me.Body = body
            Me.ClientUID = clientUID
            Me.Receiver = receiver
            Me.Processo = processo
        End Sub
        Public Property UID As String
        Public Property Title As String
        Public Property Body As String
        Public Property ClientUID As String
        Public Property Receiver As String
        Public Property Processo As Integer
    End Class
    ''' <summary>
    ''' Returns False when RestSharp records an ErrorException or anything throws, and True
    ''' otherwise. The HTTP status code is not read.
    ''' </summary>
    Public Function Send(ByVal push As Push) As Boolean
        Dim sent As Boolean = False
        sent = True
        Try
            ' A new client and request are created on each call, so no state is kept between
            ' sends.
            Dim client = New RestClient(BASEURL)
            Dim request = New RestRequest(NOTIFY_METHOD_URI, Method.POST)
            request.RequestFormat = DataFormat.Json
            request.AddHeader(API_KEY_NAME, API_KEY_VALUE)
            request.AddBody(push)
            Dim response As IRestResponse = client.Execute(request)
            If Not response.ErrorException Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
