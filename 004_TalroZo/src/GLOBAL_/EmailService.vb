Imports System.Net
Imports System.Net.Mail
Imports System.Text
Imports System.Security
Imports System.ComponentModel
Imports MilaLia.Core.Extensions

Namespace GLOBAL_
''' <summary>
''' Sends mail in two ways. The Send overloads that take SMTP settings build their own client and
''' message on each call and return an error text. The Set methods build up pSMTP and pMessage on
''' the instance, Send() sends them, and errors pile up in pError for GetLastError. State carries
''' over between sends until the Reset methods clear it.
''' </summary>
Public Class EmailService

    Private Const FOOTER As String = "<br /><br /><br /><hr><br /><p>Esta mensagem foi enviada automaticamente e o endereço de e-mail associado não é válido para resposta, pelo que as mensagens enviadas para este endereço de e-mail não serão processadas.</p>"

    Private tempSMTPServer As String = ""
    Protected tempSMTPLogin As String = ""
    Private pSMTP As New System.Net.Mail.SmtpClient()
    Protected pMessage As New System.Net.Mail.MailMessage()
    Private pError As List(Of String) = New List(Of String)

    ''' <summary>
    ''' True se o email da configuracao segue o modelo do Office365
    ''' </summary>
    Protected ReadOnly Property isOffice365 As Boolean
        Get
            ' This compares against the Description attribute of the enum value, ignoring case.
            Return tempSMTPServer.ToLower = SMTPServer.Office365.GetDescription.ToLower
        End Get
    End Property

    Public Function Send(ByVal smtpServer As String, ByVal smtpLogin As String, ByVal smtpPass As String, ByVal smtpPort As Integer, ByVal smtpSSL As Boolean, ByVal subject As String, ByVal body As String, ByVal emailsTo() As String) As String
        Dim esc As New EMAIL.EmailService
        ' The sender is the school e-mail returned by EMAIL.EmailService.
        Dim emailFrom As String = esc.GetSchoolEmail(1)
        Return Me.Send(smtpServer, smtpLogin, smtpPass, smtpPort, smtpSSL, subject, body, emailFrom, emailsTo, {""})
    End Function

    Public Function Send(ByVal smtpServer As String, ByVal smtpLogin As String, ByVal smtpPass As String, ByVal smtpPort As Integer, ByVal smtpSSL As Boolean, ByVal subject As String, ByVal body As String, ByVal emailsTo() As String, ByVal attachements() As String) As String
        Dim esc As New EMAIL.EmailService
        Dim emailFrom As String = esc.GetSchoolEmail(1)
        Return Me.Send(smtpServer, smtpLogin, smtpPass, smtpPort, smtpSSL, subject, body, emailFrom, emailsTo, attachements)
    End Function

    Public Function SendComFrom(ByVal smtpServer As String, ByVal smtpLogin As String, ByVal smtpPass As String, ByVal smtpPort As Integer, ByVal smtpSSL As Boolean, ByVal subject As String, ByVal body As String, ByVal emailsTo() As String, ByVal attachements() As String, ByVal emailFrom As String) As String
        Return Me.Send(smtpServer, smtpLogin, smtpPass, smtpPort, smtpSSL, subject, body, emailFrom, emailsTo, attachements)
    End Function

    ''' <summary>
    ''' Never throws. It returns "" on success and the exception message on failure. Server and
    ''' login are kept for isOffice365 and GetLastError.
    ''' </summary>
    Protected Function Send(ByVal smtpServer As String, ByVal smtpLogin As String, ByVal smtpPass As String, ByVal smtpPort As Integer, ByVal smtpSSL As Boolean, ByVal subject As String, ByVal body As String, ByVal emailFrom As String, ByVal emailsTo() As String, ByVal attachements() As String) As String
        Try
            tempSMTPServer = smtpServer
            tempSMTPLogin = smtpLogin

            Using smtp As New System.Net.Mail.SmtpClient(smtpServer)

                smtp.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
                smtp.Port = smtpPort
                smtp.EnableSsl = smtpSSL
                smtp.UseDefaultCredentials = False
                smtp.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                smtp.Credentials = New System.Net.NetworkCredential(smtpLogin, smtpPass)

                ' In Visual Basic, Nothing = "" is True, so a missing sender also falls back to
                ' the no-reply address.
                emailFrom = If(emailFrom = "", "no-reply@escola.example", emailFrom)

                Dim emailFooter As String = ""
                Dim prSvc As New TalroZo.EnsinoBasico.ProfessorService

                ' The no-reply footer is left out only when the sender is a teacher's address,
                ' because replies to a teacher are valid.
                If Not prSvc.ListarSeEmailEDeUmDocente(emailFrom) Then
                    emailFooter = FOOTER
                End If

                Dim mail As System.Net.Mail.MailMessage = New MailMessage
                Dim configuracao = New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
                ' The SMTP login becomes the From address when it is valid, since the school
                ' server only sends as the authenticated account. The display name comes from the
                ' configuration, or else the address.
                Dim fromAddress As String = GetFromAddress(smtpLogin, emailFrom)
                Dim displayName = If(String.IsNullOrWhiteSpace(configuracao.EmailRemetente), fromAddress, configuracao.EmailRemetente)
                mail.From = New MailAddress(fromAddress, displayName)


                If Not String.IsNullOrWhiteSpace(configuracao.EmailResponderPara) Then
                    Try
                        mail.ReplyToList.Add(New MailAddress(configuracao.EmailResponderPara, If(configuracao.EmailRemetente.NullOrEmpty, configuracao.EmailResponderPara, configuracao.EmailRemetente)))
                    Catch ex As Exception
                        Me.SetError(ex, "SetReplyTo({0}, {1})".FormatWith(configuracao.EmailResponderPara, configuracao.EmailRemetente))
                    End Try
                End If

                For Each email As String In emailsTo
                    Dim emailFixed = email.Replace(";", ",")
                    mail.To.Add(emailFixed)
                Next

                mail.Subject = subject
                ' The body is escaped before the footer is added, so the footer's HTML still
                ' renders as markup.
                mail.Body = TalroZoExtensions.EscapeToHTML(body) + emailFooter
                mail.HeadersEncoding = Encoding.UTF8
                mail.BodyEncoding = Encoding.UTF8
                mail.IsBodyHtml = True

                If attachements IsNot Nothing Then
                    For Each fileName In attachements
                        If Not String.IsNullOrWhiteSpace(fileName) Then
                            mail.Attachments.Add(New Attachment(fileName))
                        End If
                    Next
                End If

                ' Each message gets a new Message-Id that carries the host of this client.
                SetMessageId(mail, smtp)

                smtp.Send(mail)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' This resets the port to 25 and turns SSL off. Call SetPort and SetSSL after it, not before.
    ''' </summary>
    Public Sub SetSMTP(ByVal smtp As String)
        Try
            Me.pSMTP.Host = smtp
            pSMTP.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
            pSMTP.Port = 25
            pSMTP.EnableSsl = False
            pSMTP.UseDefaultCredentials = False
            pSMTP.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
            tempSMTPServer = smtp
        Catch ex As Exception
            Me.SetError(ex, "SetSMTP({0})".FormatWith(smtp))
        End Try
    End Sub

    ''' <summary>
    ''' The login recorded here is what SetFrom uses to choose the From address. Call this before
    ''' SetFrom.
    ''' </summary>
    Public Sub SetCredentials(ByVal userName As String, ByVal password As String)
        Try
            pSMTP.Credentials = New NetworkCredential(userName, password)
            tempSMTPLogin = userName
        Catch ex As Exception
            Me.SetError(ex, "SetCredentials(string, string)")
        End Try
    End Sub

    Public Sub SetPort(ByVal port As Integer)
        pSMTP.Port = port
    End Sub

    Public Sub SetSSL(ByVal ssl As Boolean)
        pSMTP.EnableSsl = ssl
    End Sub

    Dim _emailRemetente As String = Nothing

    ''' <summary>
    ''' Indica através de que endereço de email o email é enviado (remetente).
    ''' É um endereço de email da escola (pode ser SIGE) ou o remetente do email (utilizador Galmelio+)
    ''' A parametrização do nome e email do remetente é apresentado nas configurações do Galmelio+,
    ''' logo se o utilizador não preencher os campos devem ser 
    ''' </summary>
    ''' <param name="replyToAddress">Caixa de email onde o remetente pede para responder o email. Geralmente é o mesmo endereço que enviou o email.</param>
    ''' <param name="replyToDisplayName">Nome do remitente</param>
    ''' <param name="fromFallbackAddress">Email a ser usado caso o nome do remetente seja invalido. Normalmente algo como noreply@escola.pt</param>
    Public Sub SetFrom(ByVal replyToAddress As String, ByVal replyToDisplayName As String, ByVal fromFallbackAddress As String)
        ' The school sender name is read once, for Fk_Escola 1, and reused for the life of the
        ' instance.
        If _emailRemetente Is Nothing Then _emailRemetente = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.EmailRemetente) _
                                                                 .From(GalmelioDal.DALENSINOBASICO.Configuracao.Schema) _
                                                                 .Where(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola).IsEqualTo(1) _
                                                                 .ExecuteScalar(Of String)().UnNullifyString()
        SetFrom(replyToAddress, _emailRemetente, replyToDisplayName, fromFallbackAddress)
    End Sub

    ''' <summary>
    ''' Retorna email a utilizar no SMTP.
    ''' As configurações do SMTP da ESCOLA são de serviço, autorizadas 
    ''' apenas a enviar por um único endereço de email (não é o email da organização).
    ''' Logo carrega-se o e-mail com o qual foi autenticado o email de saida e
    '''a esse SE É USADO esteticamente como REMETENTE.
    ''' </summary>
    ''' <param name="smtpLogin">Login do SMTP da escola</param>
    ''' <param name="fromFallbackAddress">valor de emailFrom (endereço principal do galmelio)</param>
    ''' <returns>Endereço de email para recorrer no FROM do email</returns>
    Public Shared Function GetFromAddress(ByVal smtpLogin As String, ByVal fromFallbackAddress As String) As String
        ' The strict check parses the login with MailAddress and also applies the blocklist.
        Return If(EEmailValido(smtpLogin, True), smtpLogin, fromFallbackAddress)
    End Function

    ''' <summary>
    ''' Indica através de que endereço de email o email é enviado (remetente).
    ''' É um endereço de email da escola (pode ser SIGE) ou o remetente do email (utilizador Galmelio+)
    ''' A parametrização do nome e email do remetente é apresentado nas configurações do Galmelio+,
    ''' logo se o utilizador não preencher os campos devem ser 
    ''' </summary>
    ''' <param name="replyToAddress">Caixa de email onde o remetente pede para responder o email. Geralmente é o mesmo endereço que enviou o email.</param>
    ''' <param name="fromDisplayName">Nome e endereço de email do remitente</param>
    ''' <param name="replyToDisplayName">Nome do remitente</param>
    ''' <param name="fromFallbackAddress">Email a ser usado caso o nome do remetente seja invalido. Normalmente algo como noreply@escola.pt</param>
    Public Sub SetFrom(ByVal replyToAddress As String, ByVal fromDisplayName As String, ByVal replyToDisplayName As String, ByVal fromFallbackAddress As String)

        Try
            ' This depends on tempSMTPLogin, which SetCredentials or Send must have set first.
            Dim emailFrom As String = GetFromAddress(tempSMTPLogin, fromFallbackAddress)

            fromDisplayName = If(fromDisplayName = "", emailFrom, fromDisplayName)
            pMessage.From = New MailAddress(emailFrom, fromDisplayName)

            If Not String.IsNullOrWhiteSpace(replyToAddress) Then
                SetReplyTo(replyToAddress, replyToDisplayName)
            End If

            Dim prSvc As New TalroZo.EnsinoBasico.ProfessorService

            ' The footer is appended to the current body. Call this after SetMessage, because a
            ' later SetMessage replaces the body and drops the footer. Each call appends the
            ' footer again.
            If Not prSvc.ListarSeEmailEDeUmDocente(replyToAddress) Then
                pMessage.Body += FOOTER
            End If
        Catch ex As Exception
            Me.SetError(ex, "SetFrom({0}, {1})".FormatWith(replyToAddress, replyToDisplayName))
        End Try

    End Sub

    Public Sub SetFrom_Simples(ByVal replyToAddress As String, ByVal displayName As String, ByVal replyToDisplayName As String, ByVal fromFallbackAddress As String)
        Try
            SetFrom(replyToAddress, displayName, replyToDisplayName, fromFallbackAddress)
        Catch ex As Exception
            Me.SetError(ex, "SetFrom({0}, {1})".FormatWith(replyToAddress, displayName))
        End Try
    End Sub

    Public Sub SetTo(ByVal addresses As String)
        Try
            ' Replaces the recipients instead of adding to them, so every SendSingle goes to one
            ' address only.
            If Me.pMessage.To IsNot Nothing AndAlso Me.pMessage.To.Any Then
                Me.pMessage.To.Clear()
            End If
            Me.pMessage.To.Add(addresses)
        Catch ex As Exception
            Me.SetError(ex, "SetTo({0})".FormatWith(addresses))
        End Try
    End Sub

    Public Sub SetCC(ByVal addresses As String)
        Try
            Me.pMessage.CC.Add(addresses)
        Catch ex As Exception
            Me.SetError(ex, "SetCC({0})".FormatWith(addresses))
        End Try
    End Sub

    Public Sub SetBCC(ByVal addresses As String)
        Try
            Me.pMessage.Bcc.Add(addresses)
        Catch ex As Exception
            Me.SetError(ex, "SetBCC({0})".FormatWith(addresses))
        End Try
    End Sub

    ''' <summary>
    ''' Prepara para qual endereço irá ser respondido o correio
    ''' </summary>
    Public Sub SetReplyTo(ByVal address As String)
        Try
            Me.pMessage.ReplyToList.Add(New MailAddress(address))
        Catch ex As Exception
            Me.SetError(ex, "SetReplyTo({0})".FormatWith(address))
        End Try
    End Sub

    Public Sub SetReplyTo(ByVal address As String, ByVal displayName As String)
        Try
            ' An empty display name falls back to the address itself.
            Me.pMessage.ReplyToList.Add(New MailAddress(address, If(displayName.NullOrEmpty, address, displayName)))
        Catch ex As Exception
            Me.SetError(ex, "SetReplyTo({0}, {1})".FormatWith(address, displayName))
        End Try
    End Sub

    Public Sub ClearReplyTo()
        Me.pMessage.ReplyToList.Clear()
    End Sub

    Public Sub SetMessage(ByVal subject As String, ByVal body As String, Optional ByVal isHTML As Boolean = True)
        Me.pMessage.Subject = subject
        Me.pMessage.Body = body
        Me.pMessage.HeadersEncoding = Encoding.UTF8
        Me.pMessage.BodyEncoding = Encoding.UTF8
        Me.pMessage.IsBodyHtml = isHTML
    End Sub

    Public Sub SetAttachment(ByVal fileName As String)
        Try
            Me.pMessage.Attachments.Add(New Attachment(fileName))
        Catch ex As Exception
            Me.SetError(ex, "SetAttachment({0})".FormatWith(fileName))
        End Try
    End Sub

    Public Sub SetAttachment(ByVal name As String, ByVal file() As Byte)
        Try
            Dim util As New UtilService()
            Me.pMessage.Attachments.Add(New Attachment(util.ByteArrayToStream(file), name))
        Catch ex As Exception
            Me.SetError(ex, "SetAttachment({0}, byte())".FormatWith(name))
        End Try
    End Sub

    Public Sub SetAttachment(ByVal attach As Attachment)
        Try
            Dim util As New UtilService()
            Me.pMessage.Attachments.Add(attach)
        Catch ex As Exception
            Me.SetError(ex, "SetAttachment()")
        End Try
    End Sub

    Public Function Send() As Boolean
        Dim success = True

        'build a list of all email addresses that need to be contacted
        Dim setOfEmails As New HashSet(Of String)
        If Me.pMessage.To IsNot Nothing AndAlso Me.pMessage.To.Any Then
            setOfEmails.UnionWith(Me.pMessage.To.Select(Function(x) x.Address))
        End If
        Dim hasBcc = Me.pMessage.Bcc IsNot Nothing AndAlso Me.pMessage.Bcc.Any
        If hasBcc Then
            setOfEmails.UnionWith(Me.pMessage.Bcc.Select(Function(x) x.Address))
        End If

        'cleanup and send one by one
        Dim ccList = Me.pMessage.CC.ToList()
        Me.pMessage.To.Clear()
        Me.pMessage.Bcc.Clear()
        If Not hasBcc Then
            'If there is no CCO then we explicitly send a single email to each address
            For Each toAddress In setOfEmails
                Me.SetTo(toAddress)
                ' SendSingle comes before AndAlso so that it still runs after an earlier failure.
                success = Me.SendSingle AndAlso success
                Me.pMessage.CC.Clear()
            Next
        Else

            ' Above 30 recipients, each send is followed by a 2-second pause. For example, 40
            ' recipients take about 80 seconds. The chunks of 10 only group the loop, and every
            ' send is still a single recipient.
            Dim hasLargeList = setOfEmails.Count > 30
            'If there is CCO then we explicitly send one email at a time, breaking the setOfEmails in chunks
            For Each namesList In New UtilService().GetSplittedList(setOfEmails, 10)
                For Each name In namesList
                    Me.SetTo(name)
                    success = Me.SendSingle AndAlso success
                    Me.pMessage.CC.Clear()
                    If hasLargeList Then
                        Threading.Thread.Sleep(2000) 'if we have a lot to Bcc (30+) we want to sleep between each mail to avoid smtp rate limits
                    End If
                Next
            Next
        End If

        Me.pMessage.CC.Clear()
        For Each ccAddress In ccList
            Me.pMessage.CC.Add(ccAddress)
        Next

        Return success
    End Function

    ''' <summary>
    ''' Usar esta, é só para referencia interna
    ''' </summary>
    Private Function SendSingle() As Boolean
        Try
            ' A fresh Message-Id for each copy keeps the copies distinct.
            SetMessageId(pMessage, Me.pSMTP)
            Me.pSMTP.Send(Me.pMessage)
        Catch ex As Exception
            ' Errors accumulate across sends until ResetErrors or ResetAll.
            Me.SetError(ex)
            Return False
        End Try
        Return True
    End Function

    Public Function GetLastError() As String
        If pError Is Nothing OrElse Not pError.Any Then
            Return ""
        Else
            Dim status = String.Join(vbCrLf, {"Adicional info: Send()",
                                              "From: " + If(Me.pMessage.From IsNot Nothing, Me.pMessage.From.Address, ""),
                                              "SMTP Server: " + tempSMTPServer,
                                              "SMTP User: " + tempSMTPLogin})
            ' Repeated errors are listed once, followed by the sender and server details.
            Return String.Join(vbCrLf + vbCrLf, {String.Join(vbCrLf, Me.pError.Distinct.ToList),
                                                 status})
        End If
    End Function

    Private Sub SetError(ByVal ex As Exception, ByVal adicionalInfo As String)
        Me.pError.Add(String.Join(vbCrLf, {"Adicional info: " + adicionalInfo,
                                           ex.ToString}))
    End Sub

    Private Sub SetError(ByVal ex As Exception)
        Me.pError.Add(String.Join(vbCrLf, {ex.ToString}))
    End Sub


    ''' <summary>
    ''' From, SMTP host, port, SSL and credentials are not reset.
    ''' </summary>
    Public Sub ResetAll()
        Me.ResetMessage()
        Me.ResetTo()
        Me.ResetCC()
        Me.ResetBCC()
        Me.ResetReplyTo()
        Me.ResetAttachements()
        Me.ResetErrors()
    End Sub

    Public Sub ResetMessage()
        Me.pMessage.Subject = ""
        Me.pMessage.Body = ""
    End Sub

    Public Sub ResetTo()
        Me.pMessage.To.Clear()
    End Sub

    Public Sub ResetCC()
        Me.pMessage.CC.Clear()
    End Sub

    Public Sub ResetBCC()
        Me.pMessage.Bcc.Clear()
    End Sub

    Public Sub ResetReplyTo()
        Me.pMessage.ReplyToList.Clear()
    End Sub

    Public Sub ResetAttachements()
        Me.pMessage.Attachments.Clear()
    End Sub

    Public Sub ResetErrors()
        Me.pError = New List(Of String)
    End Sub

    Public Shared Function EEmailValido(ByVal email As String, Optional ByVal Strict As Boolean = False) As Boolean
        ' An empty or Nothing address is invalid even without strict mode.
        If String.IsNullOrEmpty(email) Then Return False

        Dim bEmailValido As Boolean = True

        ' Without strict mode the address is not parsed, and only the blocklist below applies.
        If Strict Then
            Try
                Dim endereco As MailAddress = New MailAddress(email)
                bEmailValido = True
            Catch ex As Exception
                bEmailValido = False
            End Try
        End If

        ' The address is lowercased before the blocklist check, so case does not matter.
        If Mensagens.MensagensService.EMailsInvalidos.Contains(email.ToLower) OrElse email.ToLower.Contains("@nowhere.com") Then bEmailValido = False

        Return bEmailValido
    End Function

    ''' <summary>
    ''' Permite diferenciar o email do ponto de vista do mailing (email enviado em batch com a mesma origem)
    ''' </summary>
    ''' <remarks>https://stackoverflow.com/questions/5598779/email-headers-with-message-id</remarks>
    Public Shared Sub SetMessageId(ByVal message As MailMessage, ByVal smtp As SmtpClient)
        SetMessageId(message, smtp.Host)
    End Sub

    ''' <summary>
    ''' Permite diferenciar o email do ponto de vista do mailing (email enviado em batch com a mesma origem)
    ''' </summary>
    ''' <param name="host">host que gerou o mail</param>
    ''' <remarks>https://stackoverflow.com/questions/5598779/email-headers-with-message-id</remarks>
    Public Shared Sub SetMessageId(ByVal message As MailMessage, ByVal host As String)
        message.Headers("Message-Id") = BuildMessageId(host)
    End Sub
    ''' <summary>
    ''' https://stackoverflow.com/questions/5598779/email-headers-with-message-id
    ''' </summary>
    Public Shared Function BuildMessageId(ByVal host As String) As String
        ' The value is ticks, then the GUID without hyphens, then the host, for example
        ' "<{ticks}.{32 hex}@smtp.office365.com>". The GUID keeps two ids from the same tick
        ' distinct.
        Return String.Format("<{0}.{1}@{2}>", DateTime.Now.Ticks, Guid.NewGuid().ToString("N"), host)
    End Function

    Public Enum SMTPServer
        ''' <summary>
        ''' isOffice365 compares the server name with this description text.
        ''' </summary>
        <Description("smtp.office365.com")>
        Office365 = 0
    End Enum

End Class
End Namespace
