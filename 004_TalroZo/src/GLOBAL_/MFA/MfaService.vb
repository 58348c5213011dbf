Imports System.Security.Cryptography
Imports OtpNet

Namespace GLOBAL_.MFA
    ''' <summary>
    ''' Serviço para geração e validação de códigos MFA (TOTP e Email)
    ''' </summary>
    Public Class MfaService

        ''' <summary>
        ''' Gera um novo secret key e provisioning URI para MFA
        ''' </summary>
        ''' <param name="accountIdentifier">Identificador da conta (tipicamente username ou email)</param>
        ''' <param name="issuer">Nome da aplicação (Galmelio+)</param>
        ''' <returns>Objeto com secret key e provisioning URI</returns>
        Public Function GenerateMfaSetup(accountIdentifier As String, issuer As String) As MfaSetupResult
            ' Invalid setup input throws, while VerifyMfaCode answers an empty code with False.
            If String.IsNullOrWhiteSpace(accountIdentifier) Then
                Throw New ArgumentException("Account identifier não pode ser vazio", "accountIdentifier")
            End If

            If String.IsNullOrWhiteSpace(issuer) Then
                Throw New ArgumentException("Issuer não pode ser vazio", "issuer")
            End If

            ' Gera um secret key aleatória de 20 bytes (160 bits)
            Dim secretKeyBytes = KeyGeneration.GenerateRandomKey(20)
            ' 20 bytes encode to 32 Base32 characters with no padding, which is the form
            ' authenticator apps read.
            Dim secretKey = Base32Encoding.ToString(secretKeyBytes)

            ' Gera o provisioning URI para QR code (formato Google Authenticator)
            ' Formato: otpauth://totp/<issuer>:<account>?secret=<secret>&issuer=<issuer>
            Dim encodedAccount = Uri.EscapeDataString(accountIdentifier)
            Dim encodedIssuer = Uri.EscapeDataString(issuer)
            Dim provisioningUri = String.Format(
                "otpauth://totp/{0}:{1}?secret={2}&issuer={3}&algorithm=SHA1&digits=6&period=30",
                encodedIssuer, encodedAccount, secretKey, encodedIssuer)

            Return New MfaSetupResult With {
                .SecretKey = secretKey,
                .ProvisioningUri = provisioningUri,
                .AccountIdentifier = accountIdentifier,
                .Issuer = issuer
            }
        End Function

        ''' <summary>
        ''' Verifica um código TOTP
        ''' </summary>
        ''' <param name="secretKey">Secret key em Base32</param>
        ''' <param name="code">Código de 6 dígitos inserido pelo utilizador</param>
        ''' <param name="timeToleranceSeconds">Tolerância de tempo em segundos (default: 30s = 1 período)</param>
        ''' <returns>True se o código é válido</returns>
        Public Function VerifyMfaCode(secretKey As String, code As String, Optional timeToleranceSeconds As Integer = 30) As Boolean
            ' A missing secret is a caller error and throws, whereas a bad code only fails.
            If String.IsNullOrWhiteSpace(secretKey) Then
                Throw New ArgumentException("Secret key não pode ser vazia", "secretKey")
            End If

            If String.IsNullOrWhiteSpace(code) Then
                Return False
            End If

            ' Remove espaços em branco e hífenes
            code = code.Trim().Replace(" ", "").Replace("-", "")

            ' Valida que o código tem 6 dígitos
            If code.Length <> 6 OrElse Not code.All(AddressOf Char.IsDigit) Then
                Return False
            End If

            ' Cleanup turns "123 456" or "123-456" into "123456". Invalid Base32 in the stored
            ' secret raises inside this block and is reported as a wrong code.
            Try
                ' Cria o Totp object (Base32Encoding.ToBytes aceita a string diretamente)
                Dim secretKeyBytes = Base32Encoding.ToBytes(secretKey)
                Dim totp As New Totp(secretKeyBytes, 30, OtpHashMode.Sha1, 6)

                ' Verifica com janela de tempo (permite códigos do período anterior e seguinte)
                Dim verificationWindow As New VerificationWindow(timeToleranceSeconds \ 30, timeToleranceSeconds \ 30)
                Dim timeStepMatched As Long

                ' The window is tolerance \ 30 steps on each side. With 30 the previous, current
                ' and next codes pass, 90 seconds in all. With 45 it is still one step, and below
                ' 30 only the current code passes.
                Return totp.VerifyTotp(code, timeStepMatched, verificationWindow)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Gera um código TOTP atual (útil para testes)
        ''' </summary>
        ''' <param name="secretKey">Secret key em Base32</param>
        ''' <returns>Código de 6 dígitos válido no momento</returns>
        Public Function GetCurrentMfaCode(secretKey As String) As String
            If String.IsNullOrWhiteSpace(secretKey) Then
                Throw New ArgumentException("Secret key não pode ser vazia", "secretKey")
            End If

            Dim secretKeyBytes = Base32Encoding.ToBytes(secretKey)
            Dim totp As New Totp(secretKeyBytes, 30, OtpHashMode.Sha1, 6)

            Return totp.ComputeTotp()
        End Function

        ''' <summary>
        ''' Gera um código aleatório para enviar por email
        ''' </summary>
        ''' <returns>Código de 6 dígitos</returns>
        Public Function GenerateEmailCode() As String
            Using rng As New RNGCryptoServiceProvider()
                Dim bytes(3) As Byte
                rng.GetBytes(bytes)
                ' Four random bytes are mapped to 100000..999999, so a returned code always has
                ' six digits and never starts with zero. For example, 1234567 Mod 900000 = 334567,
                ' plus 100000 gives 434567.
                Dim value = Math.Abs(CLng(BitConverter.ToInt32(bytes, 0))) Mod 900000 + 100000
                Return value.ToString()
            End Using
        End Function

        ''' <summary>
        ''' Obtém quanto tempo falta para expirar o código atual
        ''' </summary>
        ''' <returns>Segundos restantes até ao próximo código</returns>
        Public Function GetRemainingSeconds() As Integer
            ' Seconds since the Unix epoch in UTC. At 45 seconds into a period this returns 15. At
            ' an exact boundary it returns 30, so the range is 1 to 30.
            Dim unixTimestamp As Long = CLng(Math.Floor((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds))
            Dim period As Integer = 30 ' TOTP standard period
            Return period - CInt(unixTimestamp Mod period)
        End Function

    End Class

    ''' <summary>
    ''' Resultado da geração de configuração MFA
    ''' </summary>
    Public Class MfaSetupResult
        ''' <summary>
        ''' The Base32 string that VerifyMfaCode and GetCurrentMfaCode expect as secretKey.
        ''' </summary>
        Public Property SecretKey As String
        Public Property ProvisioningUri As String
        Public Property AccountIdentifier As String
        Public Property Issuer As String
    End Class
End Namespace
