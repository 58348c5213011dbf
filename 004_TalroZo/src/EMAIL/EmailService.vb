Imports System.Net.Mail
Imports BriteRix.DALDTOs

Namespace EMAIL
''' <summary>
''' The e-mail sending of the school applications: the shared sending with, on top, the sender's
''' display name and the reply-to address of the school's configuration.
''' </summary>
Partial Public Class EmailService
    Inherits BriteRix.EMAIL.EmailService

    ''' <summary>
    ''' The sender's display name (EmailRemetente) and the reply-to address (EmailResponderPara) of
    ''' school 1's configuration; "" for what is not configured.
    ''' </summary>
    Public Function Get_EmailNomeAmigavel_EmailRespondPara() As Tuple(Of String, String)
        Dim configuracao As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
        Return Tuple.Create(If(configuracao.EmailRemetente, ""), If(configuracao.EmailResponderPara, ""))
    End Function

    ''' <summary>
    ''' As the shared GravaEmailEnviado, also keeping the error text, the enrolment (as given) and the
    ''' user that saves it; returns the saved record's id.
    ''' </summary>
    Public Overloads Function GravaEmailEnviado(email As DTOEmailEnviado, pkUtilizador As Integer, tipoUtilizador As String, ip As String, user As String) As Integer
        Dim e As New InovarDal.DALIDENT.EmailEnviado
        e.Programa = email.Tipo_Programa
        e.Fk_Turma = email.FK_Turma
        e.Fk_Professor = email.FK_Professor
        e.NIFProfessor = email.NIF_Professor
        e.DataEnvio = Now
        e.EmailDe = email.Email_De
        e.EmailPara = email.Email_Para
        e.Assunto = email.Assunto_Email
        e.TextoEmail = email.Texto_Email
        e.NomeDestinatario = email.Nome_Destinatario
        e.EnvioComSucesso = email.Envio_Sucesso
        e.Fk_Utilizador = pkUtilizador
        e.TipoUtilizador = tipoUtilizador
        e.EnderecoIP = ip
        e.ErroEnvio = email._ErroEnvio
        e.Fk_Matricula = email.FK_Matricula
        Dim u As String = BriteRix.DAL.UtilService.BuildBy(user, ip, 50)
        e.Save(u)
        For Each anexo In email.Anexos_Email
            Dim a As New BriteRix.DALIMAGENS.EmailEnviadoAnexo(0)
            a.Fk_EmailEnviado = e.Pk_EmailEnviado
            a.NomeAnexo = anexo.Nome_Anexo
            a.FicheiroAnexo = anexo.Ficheiro_Anexo
            a.Save(u)
        Next
        Return e.Pk_EmailEnviado
    End Function

    Public Function GetSchoolEmail(pkEscola As Integer) As String
        Return New InovarDal.DALIDENT.Escola(pkEscola).Email
    End Function

    ''' <summary>
    ''' As the shared SendEmail, with the sender shown as nomeAmigavel and replies going to
    ''' respondePara when they are given. Returns "" on success, otherwise the error's message.
    ''' </summary>
    Public Overloads Function SendEmail(servidorSMTP As String, loginSMTP As String, passwSMTP As String, assunto As String,
                                        emailDe As String, emailPara As String, mensagem As String, usaSSL As Boolean,
                                        portaSMTP As String, nomeAmigavel As String, respondePara As String, bcc As IEnumerable(Of String)) As String
        Return Envia(servidorSMTP, loginSMTP, passwSMTP, portaSMTP, usaSSL, assunto, emailDe, emailPara, mensagem, False, Nothing, nomeAmigavel, respondePara, bcc)
    End Function

    ''' <summary>
    ''' As the shared SendEmailComAnexos (HTML body, attachments), with the sender's display name
    ''' (the school's name when none is given) and the reply-to address (emailDe when none is given).
    ''' </summary>
    Public Function SendEmailComAnexos_V2(nomeEscola As String, smtp As String, loginSMTP As String, passwSMTP As String,
                                          portaSMTP As String, usaSSL As Boolean, assunto As String, emailDe As String,
                                          emailPara As String, mensagem As String, anexos As List(Of DTOAnexoEmail),
                                          nomeAmigavel As String, respondePara As String, bcc As IEnumerable(Of String)) As String
        Return Envia(smtp, loginSMTP, passwSMTP, portaSMTP, usaSSL, assunto, emailDe, emailPara, mensagem, True, anexos,
                     If(String.IsNullOrWhiteSpace(nomeAmigavel), nomeEscola, nomeAmigavel),
                     If(String.IsNullOrWhiteSpace(respondePara), emailDe, respondePara), bcc)
    End Function

    ''' <summary>
    ''' Builds and sends the message. Blank SMTP settings take the shared defaults; a given server
    ''' sends as its login account. Several addresses in emailPara are separated by ";" or ",".
    ''' </summary>
    Private Function Envia(servidorSMTP As String, loginSMTP As String, passwSMTP As String, portaSMTP As String, usaSSL As Boolean,
                           assunto As String, emailDe As String, emailPara As String, mensagem As String, html As Boolean,
                           anexos As List(Of DTOAnexoEmail), nomeAmigavel As String, respondePara As String, bcc As IEnumerable(Of String)) As String
        Try
            Dim login = Get_Login(loginSMTP)
            Using client As New SmtpClient(Get_SMTP(servidorSMTP))
                client.Port = Get_Port(portaSMTP)
                client.EnableSsl = Get_SSL(usaSSL, login)
                client.UseDefaultCredentials = False
                client.DeliveryMethod = SmtpDeliveryMethod.Network
                client.Credentials = New Net.NetworkCredential(login, Get_Pass(passwSMTP))

                Dim emailFrom = If(String.IsNullOrWhiteSpace(servidorSMTP), emailDe, login)
                Using message As New MailMessage()
                    message.From = If(String.IsNullOrWhiteSpace(nomeAmigavel), New MailAddress(emailFrom), New MailAddress(emailFrom, nomeAmigavel))
                    message.To.Add(emailPara.Replace(";", ","))
                    If Not String.IsNullOrWhiteSpace(respondePara) Then message.ReplyToList.Add(respondePara)
                    If bcc IsNot Nothing Then
                        For Each endereco In bcc.Where(Function(x) Not String.IsNullOrWhiteSpace(x))
                            message.Bcc.Add(endereco)
                        Next
                    End If
                    message.Subject = assunto
                    message.Body = mensagem & Rodape(html)
                    message.IsBodyHtml = html
                    If anexos IsNot Nothing Then
                        For Each anexo In anexos
                            message.Attachments.Add(New Attachment(New IO.MemoryStream(anexo.Ficheiro_Anexo), anexo.Nome_Anexo))
                        Next
                    End If
                    client.Send(message)
                End Using
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    Private Shared Function Rodape(html As Boolean) As String
        Const aviso = "Esta mensagem foi enviada automaticamente e o endereço de e-mail associado não é válido para resposta, pelo que as mensagens enviadas para este endereço de e-mail não serão processadas."
        If html Then Return "<br /><br /><br /><hr><p>" & aviso & "</p>"
        Return vbNewLine & vbNewLine & vbNewLine & "_____________________________________________________________________" & vbNewLine & aviso
    End Function

End Class
End Namespace
