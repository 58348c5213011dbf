Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Mensagens
    Partial Public Class MensagensService

        ' No file shows the messages' record: a table named after DTOMensagens's message, with its fields,
        ' in the users' database this service reads, created when missing (as Utils.CheckTabelaLoginAunoExiste does).
        Private Shared Sub GaranteTabelaMensagem()
            SQL.X(BdItem.UTILIZADORES_GALMELIO,
                  "IF OBJECT_ID(N'dbo.Mensagem', N'U') IS NULL " &
                  "CREATE TABLE dbo.Mensagem (PK_Mensagem INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Remetente NVARCHAR(256) NULL, " &
                  "Destinatario NVARCHAR(256) NULL, DataEnvio DATETIME NOT NULL DEFAULT GETDATE(), DataRecepcao DATETIME NULL, Importancia INT NOT NULL DEFAULT 0, " &
                  "Assunto NVARCHAR(400) NULL, Mensagem NVARCHAR(MAX) NULL, Anexos NVARCHAR(400) NULL, Apagado BIT NOT NULL DEFAULT 0, " &
                  "ApagadoDestinatario BIT NOT NULL DEFAULT 0, Estado INT NOT NULL DEFAULT 0, CreatedBy NVARCHAR(256) NULL)",
                  SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' Sends the message from the author to each valid address (one stored message each, state Enviado).
        ''' False when no address can receive it; utilizadorLOG is who sent it, for the record.
        ''' </summary>
        Public Function EnviaMensagem(ByVal remetente As String, ByVal destinatarios As IEnumerable(Of String), ByVal importancia As DTOMensagens.NivelImportancia,
                                      ByVal assunto As String, ByVal mensagem As String, ByVal utilizadorLOG As String) As Boolean
            If destinatarios Is Nothing Then Return False
            Dim validos As List(Of String) = destinatarios.Where(Function(d) d IsNot Nothing AndAlso Not EMailsInvalidos.Contains(d.Trim().ToLower())) _
                                                          .Select(Function(d) d.Trim()).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            If validos.Count = 0 Then Return False
            GaranteTabelaMensagem()
            For Each destinatario In validos
                SQL.X(BdItem.UTILIZADORES_GALMELIO,
                      "INSERT INTO dbo.Mensagem (Remetente, Destinatario, DataEnvio, Importancia, Assunto, Mensagem, Anexos, Estado, CreatedBy) " &
                      "VALUES (@remetente, @destinatario, GETDATE(), @importancia, @assunto, @mensagem, '', @estado, @utilizador)",
                      SQL.Parameter("remetente", If(remetente, "")), SQL.Parameter("destinatario", destinatario), SQL.Parameter("importancia", CInt(importancia)),
                      SQL.Parameter("assunto", If(assunto, "")), SQL.Parameter("mensagem", If(mensagem, "")), SQL.Parameter("estado", CInt(DTOMensagens.Estados.Enviado)),
                      SQL.Parameter("utilizador", If(utilizadorLOG, "")))
            Next
            Return True
        End Function

    End Class
End Namespace
