' Keeps one configuration, stored under a fixed key, with an API key and two activation flags, and
' returns the key only when the flag for the caller's scope is set. Every read goes through
' GetConfigOrNew, which upgrades older stored records. Records lacking V2 get Ativo recomputed
' from whether a key exists. Active records lacking V3 get the personal flag switched on. Writes
' go through the private SetConfig, which sets both version flags, saves, and logs only when a
' tracked field changed.
Namespace Garredex
	Public Class PermissaoGarredex

		Private Const ModelPersistenceKey As String = "Garredex_Config"

		Public Class GarredexConfig
			Public Property ApiKey As String
			Public Property Ativo As Boolean
			Public Property V2 As Boolean
			Public Property V3 As Boolean
			Public Property AtivoParaGalmelioPessoal As Boolean
		End Class

		Public Shared Function GenerateKey() As String
			' Joins two GUIDs in "N" format (32 hex digits each) into a 64-character lowercase hex
			' string.
			Return System.Guid.NewGuid.ToString("N").ToLower & System.Guid.NewGuid.ToString("N").ToLower
		End Function

		Public Shared Function GetApiKeyIfAtivo(UtilizadorLOG As String, IP As String, ParaGalmelioPessoal As Boolean) As String
			Dim m As PermissaoGarredex.GarredexConfig = GetConfigOrNew(UtilizadorLOG, IP)
			If ParaGalmelioPessoal Then
				If m.AtivoParaGalmelioPessoal Then
					Return m.ApiKey
				End If
			Else
				If m.Ativo Then
					Return m.ApiKey
				End If
			End If

			Return String.Empty
		End Function

		Public Shared Function GetConfig(UtilizadorLOG As String, IP As String) As PermissaoGarredex.GarredexConfig
			Return GetConfigOrNew(UtilizadorLOG, IP)
		End Function

		Public Shared Sub SetConfig(ativo As Boolean, [key] As String, UtilizadorLOG As String, IP As String, AtivoParaGalmelioPessoal As Boolean)
			Dim m As PermissaoGarredex.GarredexConfig = GetConfigOrNew(UtilizadorLOG, IP)
			SetConfig(m, ativo, [key], UtilizadorLOG, IP, AtivoParaGalmelioPessoal)
		End Sub

		Private Shared Sub SetConfig(cfig As PermissaoGarredex.GarredexConfig, ativo As Boolean, [key] As String, UtilizadorLOG As String, IP As String, AtivoParaGalmelioPessoal As Boolean)
			' This is computed before the assignments and leaves out V2/V3, so a migration that
			' only adds version flags is saved but not logged.
			Dim changed As Boolean = cfig.Ativo <> ativo OrElse cfig.ApiKey <> [key] OrElse cfig.AtivoParaGalmelioPessoal <> AtivoParaGalmelioPessoal

			cfig.Ativo = ativo
			cfig.ApiKey = [key]
			cfig.V2 = True
			cfig.AtivoParaGalmelioPessoal = AtivoParaGalmelioPessoal
			cfig.V3 = True

			NewModelPersistence.SerializeModel(Of PermissaoGarredex.GarredexConfig)(cfig, ModelPersistenceKey)

			If changed Then
				Dim p As New EnsinoBasico.LogService(UtilizadorLOG, IP)
				' The key is masked as "***" plus its last four characters, e.g. "***ab12", and an
				' empty key logs nothing after "K: ".
				p.SetLog("AUTORIZACAO LIGACAO SIGA", "Autorizou: " & ativo & "; Autorizou Pessoal: " & AtivoParaGalmelioPessoal & "; K: " & If(String.IsNullOrEmpty([key]), "", "***" & Right([key], 4)), Nothing, "")
			End If
		End Sub

		Private Shared Function GetConfigOrNew(UtilizadorLOG As String, IP As String) As PermissaoGarredex.GarredexConfig
			Dim m As PermissaoGarredex.GarredexConfig = NewModelPersistence.DeSerializeModel(Of PermissaoGarredex.GarredexConfig)(ModelPersistenceKey)

			If m Is Nothing Then
				m = New PermissaoGarredex.GarredexConfig
				' A fresh record is returned unsaved, with V3 false, until SetConfig is called.
				m.V2 = True
			Else
				If Not m.V2 Then
					SetConfig(m, Not String.IsNullOrWhiteSpace(m.ApiKey), m.ApiKey, UtilizadorLOG, IP, m.AtivoParaGalmelioPessoal)
				Else
					If Not m.V3 Then
						' Inactive records without V3 are left as they are, so this check runs
						' again on every read.
						If m.Ativo Then
							SetConfig(m, Not String.IsNullOrWhiteSpace(m.ApiKey), m.ApiKey, UtilizadorLOG, IP, True)
						End If
					End If
				End If
			End If

			Return m
		End Function

	End Class
End Namespace
