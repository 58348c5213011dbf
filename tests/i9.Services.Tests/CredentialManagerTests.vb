Imports System.Collections.Specialized
Imports i9.Services.CredentialManager

Public Class CredentialManagerTests

    <Fact>
    Public Sub StoredCredentialsAreFoundByTheirKeys()
        ' Service.Store is shared state; the keys follow Credential.Login.<id>.UserName or
        ' .Password and Credential.ApiKey.<id>. The Finally block resets it so that no other test
        ' sees these values.
        Service.Store = New NameValueCollection From {
            {"Credential.Login.PESSOAL_ZIP_EXPORT.UserName", "escola"},
            {"Credential.Login.PESSOAL_ZIP_EXPORT.Password", "segredo"},
            {"Credential.ApiKey.ASKTOAI_API", "k-123"}}
        Try
            Dim login = Service.GetLogin(LoginKeys.PESSOAL_ZIP_EXPORT.Id)
            Assert.Equal("escola", login.UserName)
            Assert.Equal("segredo", login.Password)
            Assert.Equal("k-123", Service.GetApiKey(ApiKeyKeys.ASKTOAI_API.Id).Key)
            ' Ids that have no entries in the store give Nothing rather than throwing.
            Assert.Null(Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id))
            Assert.Null(Service.GetApiKey(ApiKeyKeys.MYBRIVOZA_AES.Id))
        Finally
            Service.Store = Nothing
        End Try
    End Sub

End Class
