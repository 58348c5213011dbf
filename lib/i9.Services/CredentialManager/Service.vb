Imports System.Collections.Specialized
Imports System.Configuration

Namespace CredentialManager

    Public Class Credential
        Public Property Id As String
        Public Property UserName As String
        Public Property Password As String
    End Class

    Public Class ApiKey
        Public Property Id As String
        Public Property Key As String
    End Class

    ''' <summary>
    ''' Reads the credentials kept in the running program's appSettings:
    ''' "Credential.Login.{Id}.UserName", "Credential.Login.{Id}.Password" and "Credential.ApiKey.{Id}".
    ''' A credential that is not stored gives Nothing.
    ''' </summary>
    Public NotInheritable Class Service

        Private Sub New()
        End Sub

        ''' <summary>Where the values are read; the program's appSettings unless set.</summary>
        Public Shared Property Store As NameValueCollection

        Private Shared Function Read(name As String) As String
            Return If(Store, ConfigurationManager.AppSettings)(name)
        End Function

        Public Shared Function GetLogin(id As String) As Credential
            Dim prefix = "Credential.Login." & id & "."
            Dim user = Read(prefix & "UserName")
            Dim password = Read(prefix & "Password")
            If user Is Nothing AndAlso password Is Nothing Then Return Nothing
            Return New Credential With {.Id = id, .UserName = user, .Password = password}
        End Function

        Public Shared Function GetApiKey(id As String) As ApiKey
            Dim key = Read("Credential.ApiKey." & id)
            If key Is Nothing Then Return Nothing
            Return New ApiKey With {.Id = id, .Key = key}
        End Function

    End Class

End Namespace
