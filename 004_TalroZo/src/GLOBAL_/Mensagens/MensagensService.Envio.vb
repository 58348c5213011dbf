Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Mensagens

    Partial Public Class MensagensService

        ' The users' internal messages (DTOMensagens' fields): one row per recipient in M_MensagemUtilizador, in the
        ' Identificacao database beside M_MensagemAluno; the table is created when missing.
        Private Const TABELA As String = "M_MensagemUtilizador"
        Private Shared tabelaVerificada As Boolean

        Private Shared Sub CriaTabelaSeNaoExiste()
            If tabelaVerificada Then Exit Sub
            SQL.X(BdItem.Identificacao, "IF OBJECT_ID('dbo." & TABELA & "') IS NULL CREATE TABLE dbo." & TABELA & " (" &
                  "PK_Mensagem int IDENTITY(1,1) PRIMARY KEY, Remetente nvarchar(255), Destinatario nvarchar(255), FK_Utilizador int NOT NULL DEFAULT 0, " &
                  "DataEnvio datetime NOT NULL, DataRecepcao datetime NULL, Importancia int NOT NULL DEFAULT 0, Assunto nvarchar(500), Mensagem nvarchar(max), " &
                  "Anexos nvarchar(500), Json nvarchar(max), Apagado bit NOT NULL DEFAULT 0, ApagadoDestinatario bit NOT NULL DEFAULT 0, Estado int NOT NULL DEFAULT 0, " &
                  "IdAgrupador nvarchar(50), CreatedBy nvarchar(255))")
            tabelaVerificada = True
        End Sub

        ''' <summary>
        ''' The text that names who did a change in the records (the user and the ip), as the services write it into
        ''' CreatedBy/ModifiedBy (UtilService.BuildBy).
        ''' </summary>
        Public Shared Function CriaUtilizadorLOG(ip As String, user As String) As String
            Return BriteRix.DAL.UtilService.BuildBy(user, ip, 50)
        End Function

        ''' <summary>
        ''' Sends the message to each address: one unread message row per valid distinct address, the recipient
        ''' user's id when an account has that address. False when no address is valid or the rows can't be written.
        ''' </summary>
        Public Function EnviaMensagem(remetente As String, emailsDestinatarios As IEnumerable(Of String), importancia As DTOMensagens.NivelImportancia,
                                      assunto As String, mensagem As String, utilizadorLOG As String, Optional json As String = Nothing) As Boolean
            Dim emails = If(emailsDestinatarios, Enumerable.Empty(Of String)()) _
                         .Where(Function(e) Not String.IsNullOrWhiteSpace(e) AndAlso Not EMailsInvalidos.Contains(e.Trim().ToLower())) _
                         .Select(Function(e) e.Trim()).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            If emails.Count = 0 Then Return False
            Dim ids = DaIdUtilizadorPeloEmail(emails)
            Try
                Grava(remetente, emails.Select(Function(e) Tuple.Create(e, If(ids.ContainsKey(e.ToLower()), ids(e.ToLower()), 0))), importancia, assunto, mensagem, json, utilizadorLOG)
                Return True
            Catch ex As SqlException
                Return False
            End Try
        End Function

        ''' <summary>Sends the message from the program to the users (by id), at their accounts' addresses.</summary>
        Public Function EnviaMensagemByGalmelio(idsUtilizadores As IEnumerable(Of Integer), assunto As String, mensagem As String,
                                                Optional json As String = Nothing, Optional utilizadorLOG As String = Nothing) As Boolean
            Dim emails = DaEMailPeloIdUtilizador(If(idsUtilizadores, Enumerable.Empty(Of Integer)()))
            Dim destinos = emails.Where(Function(kv) Not EMailsInvalidos.Contains(If(kv.Value, "").Trim().ToLower())) _
                                 .Select(Function(kv) Tuple.Create(kv.Value.Trim(), kv.Key)).ToList()
            If destinos.Count = 0 Then Return False
            Grava(REMETENTE_PROGRAMA, destinos, DTOMensagens.NivelImportancia.Normal, assunto, mensagem, json, If(utilizadorLOG, REMETENTE_PROGRAMA))
            Return True
        End Function

        ''' <summary>Sends the message from the program to the addresses.</summary>
        Public Function EnviaMensagemByGalmelioByEmails(emails As IEnumerable(Of String), assunto As String, mensagem As String) As Boolean
            Return EnviaMensagem(REMETENTE_PROGRAMA, emails, DTOMensagens.NivelImportancia.Normal, assunto, mensagem, REMETENTE_PROGRAMA)
        End Function

        ''' <summary>
        ''' A user's account changed its address: the messages sent to the old address (and, with moverEnviadas, those
        ''' sent from it) now belong to the new one. The new address must be valid.
        ''' </summary>
        Public Sub AlterarContaEmail(emailAntigo As String, emailNovo As String, user As String, ip As String, moverEnviadas As Boolean)
            If String.IsNullOrWhiteSpace(emailNovo) OrElse EMailsInvalidos.Contains(emailNovo.Trim().ToLower()) Then
                Throw New ArgumentException("Endereço de e-mail inválido.", NameOf(emailNovo))
            End If
            If String.IsNullOrWhiteSpace(emailAntigo) OrElse String.Equals(emailAntigo.Trim(), emailNovo.Trim(), StringComparison.OrdinalIgnoreCase) Then Exit Sub
            CriaTabelaSeNaoExiste()
            Dim antigo = SQL.Parameter("@antigo", emailAntigo.Trim())
            Dim novo = SQL.Parameter("@novo", emailNovo.Trim())
            SQL.X(BdItem.Identificacao, "UPDATE dbo." & TABELA & " SET Destinatario = @novo WHERE Destinatario = @antigo", antigo, novo)
            If moverEnviadas Then
                SQL.X(BdItem.Identificacao, "UPDATE dbo." & TABELA & " SET Remetente = @novo WHERE Remetente = @antigo",
                      SQL.Parameter("@antigo", emailAntigo.Trim()), SQL.Parameter("@novo", emailNovo.Trim()))
            End If
        End Sub

        Private Const REMETENTE_PROGRAMA As String = "Programa GalmelioAlunos"

        Private Shared Sub Grava(remetente As String, destinos As IEnumerable(Of Tuple(Of String, Integer)), importancia As DTOMensagens.NivelImportancia,
                                 assunto As String, mensagem As String, json As String, utilizadorLOG As String)
            CriaTabelaSeNaoExiste()
            ' The rows of one sending share an IdAgrupador (DTOMensagens.IdAgrupador).
            Dim agrupador = Guid.NewGuid().ToString()
            Dim envio = Now
            For Each d In destinos
                SQL.X(BdItem.Identificacao, "INSERT INTO dbo." & TABELA & " (Remetente, Destinatario, FK_Utilizador, DataEnvio, Importancia, Assunto, Mensagem, Anexos, Json, Apagado, ApagadoDestinatario, Estado, IdAgrupador, CreatedBy) " &
                      "VALUES (@remetente, @destinatario, @utilizador, @envio, @importancia, @assunto, @mensagem, '', @json, 0, 0, @estado, @agrupador, @log)",
                      SQL.Parameter("@remetente", If(remetente, "")), SQL.Parameter("@destinatario", d.Item1), SQL.Parameter("@utilizador", d.Item2),
                      SQL.Parameter("@envio", envio), SQL.Parameter("@importancia", CInt(importancia)), SQL.Parameter("@assunto", If(assunto, "")),
                      SQL.Parameter("@mensagem", If(mensagem, "")), SQL.Parameter("@json", If(json, CObj(DBNull.Value))),
                      SQL.Parameter("@estado", CInt(DTOMensagens.Estados.Enviado)), SQL.Parameter("@agrupador", agrupador), SQL.Parameter("@log", If(utilizadorLOG, "")))
            Next
        End Sub

        ''' <summary>The users' ids by their address (in lower case); addresses with no account are absent.</summary>
        Private Shared Function DaIdUtilizadorPeloEmail(emails As List(Of String)) As Dictionary(Of String, Integer)
            Dim res As New Dictionary(Of String, Integer)
            If emails.Count = 0 Then Return res
            Dim parametros = emails.Select(Function(e, i) SQL.Parameter("@e" & i, e)).ToList()
            Dim strSql = "SELECT PK_Utilizador, Email FROM Utilizador WHERE Email IN (" & String.Join(", ", parametros.Select(Function(p) p.ParameterName)) & ")"
            For Each row As DataRow In SQL.Q(BdItem.UTILIZADORES_GALMELIO, strSql, parametros.ToArray()).Rows
                Dim email = DataRows.Try(row, "Email", "").ToLower()
                If Not res.ContainsKey(email) Then res(email) = DataRows.Try(row, "PK_Utilizador", 0)
            Next
            Return res
        End Function

    End Class

End Namespace
