Imports Jose

''' <summary>
''' The tokens that take a user of the school programs to the director application: the user, the school's
''' NIF and the address the user came from, encrypted as galnevex.SingleSession's TokenManager encrypts a
''' session (PBES2-HS256 key wrap, A128CBC-HS256).
''' </summary>
Public Class TokenManager

    ''' <summary>What a director-application token carries.</summary>
    Public Class DiretorIdentityToken
        Public Property IdUser As Integer
        Public Property NifEscola As String
        Public Property Origin As String
        Public Property Exp As Long
        Public Property Iat As Long
    End Class

    ' The key is a fixed value of the installation that no file gives: read from appSettings
    ' "InovarDiretorApi.TokenKey". None set: no token is made and none is accepted.
    Private Shared Function Chave() As String
        Return System.Configuration.ConfigurationManager.AppSettings("InovarDiretorApi.TokenKey")
    End Function

    ''' <summary>A token for the user and school, valid for the given minutes.</summary>
    Public Shared Function CreateToken(ByVal idUser As Integer, ByVal nifEscola As String, ByVal source As String, ByVal expirationMinutes As Integer) As String
        Dim key As String = Chave()
        If String.IsNullOrEmpty(key) Then Throw New InvalidOperationException("A chave dos tokens do diretor (InovarDiretorApi.TokenKey) não está configurada.")
        Dim agora As Long = CLng(Math.Round((DateTime.UtcNow - Epoch).TotalSeconds))
        Dim token As New DiretorIdentityToken With {.IdUser = idUser, .NifEscola = nifEscola, .Origin = source, .Iat = agora, .Exp = agora + expirationMinutes * 60L}
        Return JWT.Encode(token, key, JweAlgorithm.PBES2_HS256_A128KW, JweEncryption.A128CBC_HS256)
    End Function

    ''' <summary>
    ''' What the token carries, or Nothing when it can't be read with the key or (unless ignoreExpiracyDate)
    ''' has expired.
    ''' </summary>
    Public Shared Function ValidateToken(ByVal token As String, ByVal ignoreExpiracyDate As Boolean) As DiretorIdentityToken
        Dim key As String = Chave()
        If String.IsNullOrEmpty(key) OrElse String.IsNullOrWhiteSpace(token) Then Return Nothing
        Dim tok As DiretorIdentityToken
        Try
            tok = JWT.Decode(Of DiretorIdentityToken)(token, key)
        Catch ex As JoseException
            Return Nothing
        End Try
        If tok Is Nothing Then Return Nothing
        If Not ignoreExpiracyDate AndAlso Epoch.AddSeconds(tok.Exp) < DateTime.UtcNow Then Return Nothing
        Return tok
    End Function

    Private Shared ReadOnly Epoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)

End Class
