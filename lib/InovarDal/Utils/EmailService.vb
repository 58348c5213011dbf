Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail

Namespace Utils

    ''' <summary>
    ''' Sends the data layer's notices by SMTP, through the server and sender of the running program's
    ''' config (system.net/mailSettings).
    ''' </summary>
    Public Class EmailService

        ''' <summary>A recipient of a notice.</summary>
        Public Class EMAILS
            Public Property Email As String
            Public Property Nome As String
        End Class

        ''' <summary>Sends to the addresses given; with none, to the configured sender's own mailbox.</summary>
        Public Sub Send(assunto As String, mensagem As String, destinatarios As EMAILS())
            Send(assunto, mensagem, If(destinatarios, {}).Where(Function(d) d IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(d.Email)).Select(Function(d) d.Email).ToArray())
        End Sub

        Public Sub Send(assunto As String, mensagem As String, emailsTo As String())
            Using smtp As New SmtpClient()
                Using msg As New MailMessage()
                    Dim para = If(emailsTo, {}).Where(Function(e) Not String.IsNullOrWhiteSpace(e)).ToList()
                    Dim remetente = TryCast(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)?.From
                    If para.Count = 0 AndAlso Not String.IsNullOrWhiteSpace(remetente) Then para.Add(remetente)
                    For Each e In para
                        msg.To.Add(e.Trim())
                    Next
                    msg.Subject = assunto
                    msg.Body = mensagem
                    msg.IsBodyHtml = True
                    smtp.Send(msg)
                End Using
            End Using
        End Sub
    End Class

End Namespace
