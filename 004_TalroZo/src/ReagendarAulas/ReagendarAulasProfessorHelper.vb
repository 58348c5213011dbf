' Notifies teachers and looks up their data. The id-based SendEmail finds the user accounts linked
' to the given teachers and fetches those accounts' e-mail addresses. It then passes the addresses
' to the address-based overload, which sends one SMTP e-mail and also posts an internal message.
' Both overloads return an empty string on success and the first error text otherwise.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace ReagendarAulas
	Public Class ReagendarAulasProfessorHelper
		Public Shared Function GetEmailProfessor(idProfessor As Integer) As String
			Dim p As New GalmelioDal.DALIDENT.Professor(idProfessor)
			Return p.Email
		End Function

		Public Shared Function SendEmail(assunto As String, msg As String, idProfessores As IEnumerable(Of Integer), IP As String, UserName As String) As String
			Dim res As String
			' BuildIN writes the id list directly into the SQL text, so the query runs with
			' EmptyParam.
			Dim sql = GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).From(GalmelioDal.DALIDENT.Tables.LigacaoUtilizadorProfessor).BuildSqlStatement() &
							"WHERE " & GalmelioDal.DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor &
							" IN " & GLOBAL_.UtilService.BuildIN(idProfessores, "")
			Dim result = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Ident, sql, MilaLia.Core.SQL.EmptyParam)

			Dim ids As New List(Of Integer)
			For Each r As Data.DataRow In result.Rows
				' A row without a readable user id gives -1, which is then removed. Teachers with
				' no linked user simply drop out.
				ids.Add(r.Try(GalmelioDal.DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, -1))
			Next
			ids.RemoveAll(Function(x) x = -1)
			If ids.Any Then
				Dim u As New TalroZo.GLOBAL_.UtilizadorService()
				Dim mails = u.GetEMailUtilizadores(ids).Values.ToList()
				res = SendEmail(assunto, msg, mails, IP, UserName)
			Else
				res = "Professor não têm perfil de utilizador!"
			End If

			Return res
		End Function
		Public Shared Function SendEmail(assunto As String, msg As String, emailDestinatarios As IEnumerable(Of String), IP As String, UserName As String) As String
			Dim _res = "Sem destinatários para enviar!"
			emailDestinatarios = emailDestinatarios.Where(Function(x) TalroZo.GLOBAL_.EmailService.EEmailValido(x, False))
			' Stops before loading any configuration when no address passes validation.
			If IsNothing(emailDestinatarios) OrElse Not emailDestinatarios.Any Then Return _res
			' The SMTP settings and the sender come from the records with id 1.
			Dim conf As New GalmelioDal.DALENSINOBASICO.Configuracao(1)
			Dim esc As New GalmelioDal.DALIDENT.Escola(1)
			Dim eS As New TalroZo.EMAIL.EmailService()
			Dim mS As New GLOBAL_.Mensagens.MensagensService()

			Dim erros As New List(Of String)
			Dim emails = emailDestinatarios.Where(Function(x) GLOBAL_.EmailService.EEmailValido(x, True))
			Dim fromAdress = New EMAIL.EmailService().Get_EmailNomeAmigavel_EmailRespondPara()
			' One e-mail goes to all the valid addresses, joined by ToCsv. CRLF line breaks in the
			' body become HTML <br> tags.
			If Not IsNothing(emails) AndAlso emails.Any Then erros.Add(eS.SendEmail(conf.Smtp, conf.LoginSMTP, conf.PasswSMTP, assunto, esc.Email, emails.ToCsv(), msg.Replace(Chr(13) + Chr(10), "<br>"), conf.SMTPEnableSSL, conf.PortaSMTP, fromAdress.Item1, fromAdress.Item2, Nothing))
			' An empty string from the mail service means success, so it is removed.
			erros.RemoveAll(Function(x) x = "")

			' The internal message is sent even if the e-mail failed. If both fail, the e-mail
			' error is returned because it was added first.
			If Not mS.EnviaMensagem("Programa GalmelioAlunos", emailDestinatarios, DALDTOs.DTOMensagens.NivelImportancia.Importante, assunto, msg, GLOBAL_.Mensagens.MensagensService.CriaUtilizadorLOG(IP, UserName)) Then erros.Add("Não foi possível enviar a notificação")
			If erros.Any Then
				Return erros.First
			Else
				Return ""
			End If

		End Function

		Public Shared Function GetProfessores(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
			Dim c = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.Professor.Schema).Where(GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor).In(CType(ids, IEnumerable)).ExecuteAsCollection(Of GalmelioDal.DALIDENT.ProfessorCollection)()
			' Teachers with no matching row are left out of the result.
			Return c.ToDictionary(Function(k) k.Pk_Professor, Function(v) v.Nome)
		End Function
	End Class
End Namespace
