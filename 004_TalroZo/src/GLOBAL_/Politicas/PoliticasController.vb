' Loads, edits and saves a single policies model stored under a fixed key, holding privacy and
' usage settings plus the user id kept in FK_Utilizador_DPO. LoadPoliticas fills the cached model
' and also snapshots that id. The getters and setter load lazily on first use. Save writes the
' model, then compares the id with the snapshot and sends one message to the previous holder and
' one to the new holder.
#Region " Imports "

Imports TalroZo.DALDTOs.DTOMensagens
Imports MilaLia.Core.Extensions.Collections


#End Region

Namespace GLOBAL_.Politicas

	Public Class PoliticasController

#Region " Members "

		Private Const KEYPoliticas As String = "POLITICASDEUSO"

		Private _politicas As Politicas

		''' <summary>
		''' Snapshot of FK_Utilizador_DPO taken at load; Save compares against it and then refreshes
		''' it.
		''' </summary>
		Private FK_Utilizador_DPO_Original As Integer

#End Region 'Members

#Region " Private Methods "

		''' <summary>
		''' When nothing is stored, a new Politicas with defaults is used, so FK_Utilizador_DPO
		''' starts at 0; calling this again discards unsaved edits.
		''' </summary>
		Private Sub LoadPoliticas()
			Dim politicas = NewModelPersistence.DeSerializeModel(Of Politicas)(KEYPoliticas)
			If politicas Is Nothing Then politicas = New Politicas
			_politicas = politicas
			FK_Utilizador_DPO_Original = _politicas.FK_Utilizador_DPO
		End Sub

		''' <summary>
		''' Always reloads, unlike the lazy getters, so any pending Set_FK_Utilizador_DPO change is
		''' lost.
		''' </summary>
		Public Function LoadAndGetPoliticas() As Politicas
			LoadPoliticas()
			Return _politicas
		End Function

#End Region 'PRIVATE METHODS

#Region " Public Methods "

		Public Sub Save(user As String, userID As Integer, ip As String)
			' Nothing was ever loaded or set, so there is nothing to write.
			If (_politicas Is Nothing) Then Return
#Disable Warning BC42016 ' Conversão implícita de "Politicas" para "Politicas"
			NewModelPersistence.SerializeModel(Of Politicas)(_politicas, KEYPoliticas)
#Enable Warning BC42016 ' Conversão implícita de "Politicas" para "Politicas"

			' The auditor held at the last load or save is compared with the current one, so messages go out
			' only when the auditor changed since the last load or save.
			If FK_Utilizador_DPO_Original <> _politicas.FK_Utilizador_DPO Then
				Dim objMensagensService As New Mensagens.MensagensService

				Dim logID = Mensagens.MensagensService.CriaUtilizadorLOG(ip, user)

				' One lookup covers the old holder, the new holder and the acting user.
				Dim dicEmails = Mensagens.MensagensService.DaEMailPeloIdUtilizador(New Integer() {FK_Utilizador_DPO_Original, _politicas.FK_Utilizador_DPO, userID})
				Dim autor = dicEmails.Try(userID, "")
				' The sender falls back to the login name when userID yields no address.
				If String.IsNullOrWhiteSpace(autor) Then autor = user
				Dim texto = "RGPD"

				Dim toUser = dicEmails.Try(FK_Utilizador_DPO_Original, "")
				If EmailService.EEmailValido(toUser, False) Then  _
					objMensagensService.EnviaMensagem(autor, {toUser}, NivelImportancia.Importante, texto,
													  "Foi-lhe removida a competência de auditor de acessos a dados pessoais." & Environment.NewLine &
													  "A partir desta data deixou de poder aceder à respetiva ferramenta", logID)

				toUser = dicEmails.Try(_politicas.FK_Utilizador_DPO, "")
				If EmailService.EEmailValido(toUser, False) Then  _
					objMensagensService.EnviaMensagem(autor, {toUser}, NivelImportancia.Importante, texto,
													  "Foi-lhe atribuída a competência de auditor de acessos a dados pessoais." & Environment.NewLine &
													  "A partir desta data pode aceder à respetiva ferramenta, através do atalho ""RGPD"" que se encontra no cabeçalho do programa.", logID)
				' Refreshing the snapshot means a second Save with no further change sends no
				' messages.
				FK_Utilizador_DPO_Original = _politicas.FK_Utilizador_DPO
			End If
		End Sub

		Public Function GetPrivacidade() As Politicas.Config
			If _politicas Is Nothing Then LoadPoliticas()
			Return _politicas.privacidade
		End Function

		Public Function GetUtilizacao() As Politicas.Config
			If _politicas Is Nothing Then LoadPoliticas()
			Return _politicas.utilizacao
		End Function

		Public Function Get_FK_Utilizador_DPO() As Integer
			If _politicas Is Nothing Then LoadPoliticas()
			Return _politicas.FK_Utilizador_DPO
		End Function

		''' <summary>
		''' Changes only the cached model; Save must follow to persist it and notify.
		''' </summary>
		Public Sub Set_FK_Utilizador_DPO(FK_Utilizador_DPO As Integer)
			If _politicas Is Nothing Then LoadPoliticas()
			_politicas.FK_Utilizador_DPO = FK_Utilizador_DPO
		End Sub

		''' <summary>
		''' Builds a fresh controller, so it reads stored state. Example: stored 7 and idUser 7
		''' gives True; stored 0 gives False for any id.
		''' </summary>
		Public Shared Function IsUser_DPO(idUser As Integer) As Boolean
			If idUser = 0 Then Return False
			Dim FK_DPO = (New PoliticasController).Get_FK_Utilizador_DPO()
			Return FK_DPO > 0 AndAlso FK_DPO = idUser
		End Function

#End Region 'METHODS


		Public Class Politicas
			Property privacidade As New Config
			Property utilizacao As New Config
			Property FK_Utilizador_DPO As Integer = 0

			Public Class Config
				''' <summary>
				''' Defaults are empty strings, LinkExterno True, and both availability flags False.
				''' </summary>
				Public Sub New()
					URLExterno = ""
					DocumentoHTML = ""
					LinkExterno = True
				End Sub

				Property Disponivel As Boolean
				Property DisponivelConsulta As Boolean
				Property LinkExterno As Boolean
				Property URLExterno As String
				Property DocumentoHTML As String
			End Class

		End Class

	End Class

End Namespace
