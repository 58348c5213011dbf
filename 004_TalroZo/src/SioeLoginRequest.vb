''' <summary>
''' Login request body carrying an authentication type and its key.
''' </summary>
Public Class SioeLoginRequest
    Public Property auth_type As String
    Public Property auth_key As String
End Class
