''' <summary>
''' Login reply holding the access token and its expiry, both strings.
''' </summary>
Public Class SioeLoginResponse
    Public Property access_token As String
    Public Property expires_in As String
End Class
