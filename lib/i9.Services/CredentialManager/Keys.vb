Namespace CredentialManager

    ''' <summary>
    ''' The name under which a credential is stored.
    ''' </summary>
    Public NotInheritable Class CredentialKey

        ''' <summary>
        ''' The name Service puts in the appSettings key, e.g. Credential.ApiKey.PESSOAL_TRANSF_API.
        ''' </summary>
        Public ReadOnly Property Id As String

        Public Sub New(id As String)
            Me.Id = id
        End Sub

        ''' <summary>
        ''' Returning Id lets a key print or be concatenated as its plain name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Id
        End Function

    End Class

    ''' <summary>
    ''' The stored logins (user name and password).
    ''' </summary>
    Public NotInheritable Class LoginKeys

        ''' <summary>
        ''' Private so no instance exists; only the shared keys are used.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each Id equals its field name; Service.GetLogin reads Credential.Login.{Id}.UserName and
        ''' .Password for it. Shared ReadOnly gives one instance per key.
        ''' </summary>
        Public Shared ReadOnly MISI_ZIP_IMPORT As New CredentialKey("MISI_ZIP_IMPORT")
        Public Shared ReadOnly PESSOAL_ZIP_EXPORT As New CredentialKey("PESSOAL_ZIP_EXPORT")

    End Class

    ''' <summary>
    ''' The stored API keys.
    ''' </summary>
    Public NotInheritable Class ApiKeyKeys

        ''' <summary>
        ''' Private so no instance exists; only the shared keys are used.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Read by Service.GetApiKey from Credential.ApiKey.{Id}; each Id equals its field name.
        ''' </summary>
        Public Shared ReadOnly PESSOAL_SIOE_PUBLIC_API As New CredentialKey("PESSOAL_SIOE_PUBLIC_API")
        Public Shared ReadOnly PESSOAL_TRANSF_API As New CredentialKey("PESSOAL_TRANSF_API")
        Public Shared ReadOnly STUDENTSENDER_APOIO_API As New CredentialKey("STUDENTSENDER_APOIO_API")
        Public Shared ReadOnly MYBRIVOZA_AES As New CredentialKey("MYBRIVOZA_AES")
        Public Shared ReadOnly ASKTOAI_API As New CredentialKey("ASKTOAI_API")

    End Class

End Namespace
