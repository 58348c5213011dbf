' Builds an MFA setup and checks that its provisioning URI is a TOTP key URI carrying the secret,
' with the @ in the label percent-encoded, and that the current code verifies with a space
' inserted while 12345 is refused.
Imports TalroZo.GLOBAL_.MFA

Public Class MfaServiceTests

    <Fact>
    Public Sub SetupGivesASecretWhoseCurrentCodeVerifies()
        Dim service As New MfaService()
        Dim setup = service.GenerateMfaSetup("ana@escola.pt", "Escola")

        Assert.StartsWith("otpauth://totp/Escola:ana%40escola.pt?secret=" & setup.SecretKey, setup.ProvisioningUri)
        Dim code = service.GetCurrentMfaCode(setup.SecretKey)
        Assert.True(service.VerifyMfaCode(setup.SecretKey, code.Substring(0, 3) & " " & code.Substring(3)))
        Assert.False(service.VerifyMfaCode(setup.SecretKey, "12345"))
    End Sub

End Class
