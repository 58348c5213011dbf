' Keeps an on/off flag and an API key as one serialized model under a fixed persistence key. Every
' read goes through GetConfigOrNew, which normalizes the key and, when the flag is on but the key
' is blank, switches it off. Writes are persisted only when something changed, and each change is
' logged with the key masked.
Imports Newtonsoft.Json
Imports System.Web.UI
Imports MilaLia.Core.SQL
Imports System.Xml.XPath


Namespace RepositorioAvaliacoes.Client
Public Class RepositorioAvaliacoesPermissao
    Private Const ModelPersistenceKey As String = "RepositorioAvaliacoes_Config"

    ''' <summary>
    ''' Two GUIDs in "N" format, 32 hex digits each, give a 64-character lowercase hex key.
    ''' </summary>
    Public Shared Function GenerateKey() As String
        Return System.Guid.NewGuid().ToString("N").ToLower() & System.Guid.NewGuid().ToString("N").ToLower()
    End Function

    ''' <summary>
    ''' An empty result means the flag is off, or it was on with a blank key and GetConfigOrNew
    ''' switched it off.
    ''' </summary>
    Public Shared Function GetApiKeyIfAtivo(UtilizadorLOG As String, IP As String) As String
        Dim repositorioAvaliacoesConfig = GetConfigOrNew(UtilizadorLOG, IP)
        If repositorioAvaliacoesConfig.Ativo Then
            Return repositorioAvaliacoesConfig.ApiKey
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function GetConfig(UtilizadorLOG As String, IP As String) As RepositorioAvaliacoesConfig
        Return GetConfigOrNew(UtilizadorLOG, IP)
    End Function

    Public Shared Sub SetConfig(ativo As Boolean, key As String, UtilizadorLOG As String, IP As String)
        Dim repositorioAvaliacoesConfig = GetConfigOrNew(UtilizadorLOG, IP)
        SetConfig(repositorioAvaliacoesConfig, ativo, key, UtilizadorLOG, IP)
    End Sub

    Private Shared Sub SetConfig(cfig As RepositorioAvaliacoesConfig, ativo As Boolean, key As String, UtilizadorLOG As String, IP As String)

        ' Skipping unchanged values avoids rewriting the model and writing a log entry on every
        ' read.
        Dim hasChanges = Not cfig.Ativo = ativo OrElse Not cfig.ApiKey = key
        If Not hasChanges Then Return

        cfig.Ativo = ativo
        cfig.ApiKey = key
        NewModelPersistence.SerializeModel(cfig, ModelPersistenceKey)

        ' Only the last four characters are logged, for example "****" plus the final four of a
        ' 64-character key. A key of four characters or fewer appears in full after the asterisks.
        Dim keyLog As String = If(String.IsNullOrEmpty(key), "", "****" & Right(key, 4))
        Dim logService = New EnsinoBasico.LogService(UtilizadorLOG, IP)
        logService.SetLog("AUTORIZACAO LIGACAO REPOSITORIO DE AVALIACOES", "Autorizou: " & CStr(ativo) & "; K: " & keyLog, Nothing, "")
    End Sub

    Private Shared Function GetConfigOrNew(UtilizadorLOG As String, IP As String) As RepositorioAvaliacoesConfig


        ' When no model is stored yet, a default is returned, with the flag off and the key not
        ' set.
        Dim repositorioAvaliacoesConfig = NewModelPersistence.DeSerializeModel(Of RepositorioAvaliacoesConfig)(ModelPersistenceKey)
        If repositorioAvaliacoesConfig Is Nothing Then
            Return New RepositorioAvaliacoesConfig
        End If

        ' A null or whitespace-only key is stored in memory as "".
        repositorioAvaliacoesConfig.ApiKey = If(String.IsNullOrWhiteSpace(repositorioAvaliacoesConfig.ApiKey), "", repositorioAvaliacoesConfig.ApiKey)
        ' A read can write: when the flag is on and the key is blank, the config is saved with the
        ' flag off and the change is logged. When a key is present, SetConfig finds no change and
        ' returns.
        If repositorioAvaliacoesConfig.Ativo Then
            SetConfig(repositorioAvaliacoesConfig, Not String.IsNullOrWhiteSpace(repositorioAvaliacoesConfig.ApiKey), repositorioAvaliacoesConfig.ApiKey, UtilizadorLOG, IP)
        End If

        Return repositorioAvaliacoesConfig
    End Function

    Public Class RepositorioAvaliacoesConfig
        Public Property ApiKey As String
        Public Property Ativo As Boolean
    End Class

End Class
End Namespace
