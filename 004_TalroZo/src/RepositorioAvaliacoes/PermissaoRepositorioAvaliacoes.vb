' Keeps an on/off flag and an API key for the evaluations repository link in NewModelPersistence
' under one fixed key, and logs changes. Every public read goes through GetConfigOrNew. It
' deserializes the stored config and creates a default one when nothing is stored. If the stored
' config is active, it saves it again. Saving writes the whole config and logs only when the flag
' or the key changed. Nothing is cached, so each call reads storage again.
Imports GalmelioDotNet
Imports GalmelioDotNet.My.Resources
Imports TalroZo.EnsinoBasico
Imports TalroZo.Model
Imports System.Web
Imports System.Web.Mvc
Imports GalmelioDotNet.com.galmelio.moni.ws.ws.WSCalendario
Imports GalmelioDotNet.com.galmelio.moni.ws.ws.WSEscola
Imports GalmelioDotNet.com.galmelio.moni.ws.ws.WSTurma
Imports System.Web.Script.Serialization


Namespace RepositorioAvaliacoes
Public Class PermissaoRepositorioAvaliacoes

    Private Const ModelPersistenceKey As String = "RepositorioAvaliacoes_Config"

    ''' <summary>
    ''' Two GUIDs in "N" format give 32 hex digits each without hyphens, so the key is 64
    ''' characters.
    ''' </summary>
    Public Shared Function GenerateKey() As String
        Return Guid.NewGuid().ToString("N").ToLower() & Guid.NewGuid().ToString("N").ToLower()
    End Function

    Public Shared Function GetApiKeyIfAtivo(UtilizadorLOG As String, IP As String) As String
        Dim cfig = GetConfigOrNew(UtilizadorLOG, IP)
        ' An inactive config yields an empty string, not its stored key.
        If cfig.Ativo Then Return cfig.ApiKey Else Return String.Empty
    End Function

    Public Shared Function GetConfig(UtilizadorLOG As String, IP As String) As RepositorioAvaliacoesConfig
        Return GetConfigOrNew(UtilizadorLOG, IP)
    End Function

    Public Shared Sub SetConfig(ativo As Boolean, key As String, UtilizadorLOG As String, IP As String)
        Dim cfig = GetConfigOrNew(UtilizadorLOG, IP)
        SetConfig(cfig, ativo, key, UtilizadorLOG, IP)
    End Sub

    Private Shared Sub SetConfig(cfig As RepositorioAvaliacoesConfig, ativo As Boolean, key As String, UtilizadorLOG As String, IP As String)
        ' Computed before overwriting. VB string <> treats Nothing and "" as equal, so changing
        ' the key between them is not logged.
        Dim logRegister = (cfig.Ativo <> ativo) OrElse (cfig.ApiKey <> key)
        cfig.Ativo = ativo
        cfig.ApiKey = key
        NewModelPersistence.SerializeModel(cfig, ModelPersistenceKey)
        If logRegister Then
            Dim LogService As New LogService(UtilizadorLOG, IP)
            ' Keeps only the last four characters, e.g. "abcdef12" becomes "****ef12". For "abc",
            ' Math.Max keeps the start at 0, giving "****abc".
            Dim keyLog As String = If(String.IsNullOrEmpty(key), "", "****" & key.Substring(Math.Max(0, key.Length - 4)))
            LogService.SetLog("AUTORIZACAO LIGACAO REPOSITORIO DE AVALIACOES", "Autorizou: " & ativo & "; K: " & keyLog, Nothing, "")
        End If
    End Sub

    Private Shared Function GetConfigOrNew(UtilizadorLOG As String, IP As String) As RepositorioAvaliacoesConfig
        Dim cfig = NewModelPersistence.DeSerializeModel(Of RepositorioAvaliacoesConfig)(ModelPersistenceKey)
        If cfig Is Nothing Then
            cfig = New RepositorioAvaliacoesConfig()
        ElseIf cfig.Ativo Then
            ' If the stored config is active but its key is blank, it is saved as inactive and
            ' logged. If it is active with a key, it is re-saved unchanged and not logged.
            SetConfig(cfig, Not String.IsNullOrWhiteSpace(cfig.ApiKey), cfig.ApiKey, UtilizadorLOG, IP)
        End If
        Return cfig
    End Function

    ''' <summary>
    ''' A new instance has ApiKey Nothing and Ativo False.
    ''' </summary>
    Public Class RepositorioAvaliacoesConfig
        Public Property ApiKey As String
        Public Property Ativo As Boolean
    End Class

End Class
End Namespace
