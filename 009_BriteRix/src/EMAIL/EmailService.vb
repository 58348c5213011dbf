' Sends plain-text and HTML e-mail over SMTP, filling any blank server, login, password or port
' from built-in defaults through the Get_* helpers. Both send methods return the exception message
' on failure and an empty string on success. It also keeps a history of sent mail:
' GravaEmailEnviado stores a message and then its attachments under the new message key,
' DaEmailsEnviados reads them back newest first, and ApagarEmail archives a message as a
' deleted-mail record before removing it. EnviaConvocatoriaAosProfsDaTurma builds a class-council
' meeting notice from a minutes record and sends it through SendEmail, with the teachers as BCC.
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Net
Imports System.Drawing
Imports System.IO
Imports MilaLia.Core.Extensions
Imports BriteRix.DAL
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports BriteRix.DALIMAGENS

Namespace EMAIL
Public Class EmailService

    ''' <summary>
    ''' The Description holds the host name. SendEmail compares the trimmed server argument against
    ''' it through GetDescription.
    ''' </summary>
    Public Enum SMTPServer
        <Description("smtp.office365.com")> Office365
    End Enum

#Region " Parametros Predefinidos "

    'Constantes
    Const _smtp = "smtp.gmail.com" 'https://support.google.com/a/answer/176600?hl=pt-PT
    Const _login = "noreply.sender@mail.example"
    ''' <summary>
    ''' Read from the application settings once, when the class is first used. If the setting is
    ''' absent this is Nothing, and Get_Pass returns Nothing for a blank password.
    ''' </summary>
    Shared ReadOnly _pass As String = System.Configuration.ConfigurationManager.AppSettings("EmailService.Password") 'the default account's password comes from the config
    Const _port = 587 'https://support.google.com/a/answer/176600?hl=pt-PT
    Const _ssl = True

    ''' <summary>
    ''' Only an exact empty string (or Nothing, which VB compares equal to "") selects the default
    ''' host. A value of " " is not trimmed and is passed through as the host name.
    ''' </summary>
    Protected Function Get_SMTP(smtp As String) As String
        If smtp = "" Then
            Return _smtp
        End If

        Return smtp
    End Function

    Protected Function Get_Login(login As String) As String
        If login = "" Then
            Return _login
        End If

        Return login
    End Function

    Protected Function Get_Pass(pass As String) As String
        If pass = "" Then
            Return _pass
        End If

        Return pass
    End Function

    ''' <summary>
    ''' Both "" and "0" select the default port 587. Any other text goes through CInt, which throws
    ''' on text such as "abc". The calling methods catch that and return its message.
    ''' </summary>
    Protected Function Get_Port(port As String) As Integer
        If port = "" OrElse port = "0" Then
            Return _port
        End If

        Return CInt(port)
    End Function

    ''' <summary>
    ''' SSL is forced on whenever the login is the default account. A blank login resolves to that
    ''' account in Get_Login, so it always gets SSL whatever the ssl argument says.
    ''' </summary>
    Protected Function Get_SSL(ssl As Boolean, login As String) As Boolean
        If login = _login Then
            Return True
        End If

        Return ssl
    End Function

#End Region

    ''' <summary>
    ''' Resolves server, login, password, port and SSL through the Get_* helpers and sends one
    ''' plain-text message. It returns "" when the send succeeds, otherwise the caught exception's
    ''' message.
    ''' </summary>
    Public Function SendEmail(servidorSMTP As String, loginSMTP As String, passwSMTP As String, assunto As String _
                           , emailDe As String, emailPara As String, mensagem As String, usaSSL As Boolean _
                           , portaSMTP As String, Optional bcc As IEnumerable(Of String) = Nothing) As String
        Try
            Dim smtp = Get_SMTP(servidorSMTP)
            Dim login = Get_Login(loginSMTP)

            Dim emailFrom = emailDe
            ' For Office 365 the From address becomes the raw loginSMTP argument, not the resolved
            ' login. For example, " smtp.office365.com " matches after trimming; for any other
            ' server, emailDe stays the sender.
            If Trim(servidorSMTP) = SMTPServer.Office365.GetDescription() Then emailFrom = loginSMTP

            ' Using disposes the client after the send, and also when an exception leaves the
            ' block.
            Using client As New SmtpClient(smtp)

                client.DeliveryMethod = SmtpDeliveryMethod.Network

                Dim pass = Get_Pass(passwSMTP)

                client.Port = Get_Port(portaSMTP)
                client.EnableSsl = Get_SSL(usaSSL, login)
                client.UseDefaultCredentials = False
                client.DeliveryMethod = SmtpDeliveryMethod.Network
                ' Credentials use the resolved login and password, so a blank password falls back
                ' to the configured one.
                client.Credentials = New Net.NetworkCredential(login, Get_Pass(passwSMTP))

                ' Three line breaks and a rule separate the body from a fixed notice that the
                ' sending address does not accept replies.
                Dim footer = vbNewLine & vbNewLine & vbNewLine
                footer += "_____________________________________________________________________"
                footer += vbNewLine & "Esta mensagem foi enviada automaticamente e o endereço de e-mail associado não é válido para resposta, "
                footer += vbNewLine & "pelo que as mensagens enviadas para este endereço de e-mail não serão processadas."

                Dim message As New System.Net.Mail.MailMessage(emailFrom, emailPara, assunto, mensagem & footer)
                message.IsBodyHtml = False

                ' Each entry becomes a blind copy. Nothing or an empty sequence sends the message
                ' with no BCC recipients.
                If bcc IsNot Nothing AndAlso bcc.Count > 0 Then
                    For i = 0 To bcc.Count - 1
                        message.Bcc.Add(bcc(i))
                    Next
                End If

                client.Send(message)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' HTML variant with attachments. Replies are directed to emailDe under the school name, while
    ''' From may be replaced by the login.
    ''' </summary>
    Public Function SendEmailComAnexos(nomeEscola As String, _
                                       smtp As String, _
                                       loginSMTP As String, _
                                       passwSMTP As String, _
                                       portaSMTP As String, _
                                       usaSSL As Boolean, _
                                       assunto As String, _
                                       emailDe As String, _
                                       emailPara As String, _
                                       mensagem As String, _
                                       anexos As List(Of DTOAnexoEmail)) As String
        Dim client As SmtpClient = Nothing

        Try
            Dim utilSvc As New UtilService()

            Dim servidor = Get_SMTP(smtp)

            client = New SmtpClient(servidor)

            Dim emailFrom = emailDe

            ' With a blank server, the default port rules apply. With a custom server, the port is
            ' set only when portaSMTP is numeric; otherwise SmtpClient keeps its own default port.
            If Trim(smtp) = "" Then
                client.Port = Get_Port(portaSMTP)
            ElseIf IsNumeric(portaSMTP) Then
                client.Port = CInt(portaSMTP)
            End If

            Dim login = Get_Login(loginSMTP)

            ' Any non-blank server sends From the resolved login. Only the default server sends
            ' From emailDe.
            If Trim(smtp) <> "" Then
                emailFrom = login
            End If

            client.EnableSsl = Get_SSL(usaSSL, login)
            client.UseDefaultCredentials = False
            client.DeliveryMethod = SmtpDeliveryMethod.Network
            client.Credentials = New Net.NetworkCredential(login, Get_Pass(passwSMTP))

            ' The footer uses <br /> instead of line breaks because the body is sent as HTML.
            Dim footer = "<br />" & "<br />" & "<br />"
            footer += "_____________________________________________________________________"
            footer += "<br />" & "Esta mensagem foi enviada automaticamente e o endereço de e-mail associado não é válido para resposta, "
            footer += "<br />" & "pelo que as mensagens enviadas para este endereço de e-mail não serão processadas."

            Dim message As New System.Net.Mail.MailMessage(emailFrom, emailPara, assunto, mensagem & footer)

            ' The Reply-To address is added even when From was replaced. For example, a reply to a
            ' message sent from the login goes to emailDe, shown as nomeEscola.
            message.ReplyToList.Add(New MailAddress(emailDe, nomeEscola))

            message.IsBodyHtml = True

            ' Each attachment's bytes are wrapped in a stream by UtilService and named with
            ' Nome_Anexo. If anexos is Nothing, the loop throws inside the Try, and that message
            ' is returned.
            For Each anexoEmail In anexos
                Dim stream As IO.Stream = utilSvc.ByteArrayToStream(anexoEmail.Ficheiro_Anexo)
                Dim anexo = New System.Net.Mail.Attachment(stream, anexoEmail.Nome_Anexo)
                message.Attachments.Add(anexo)
            Next

            client.Send(message)
        Catch ex As Exception
            Return ex.Message
        Finally
            ' Runs after a successful send and after the Catch has chosen its return value.
            client.Dispose()
        End Try
        Return ""
    End Function

#Region " Email Enviados & Apagados "

    ''' <summary>
    ''' Returns the sent messages for one teacher and program, newest first. Each row triggers one
    ''' further query for its attachments.
    ''' </summary>
    Public Function DaEmailsEnviados(IDProfessor As Integer, TipoPrograma As String) As List(Of DTOEmailEnviado)
        Dim emailEnviado = New List(Of DTOEmailEnviado)()

        Dim ds As DataSet = DALIDENT.DB.Select().
            From(DALIDENT.EmailEnviado.Schema).
            Where(DALIDENT.EmailEnviado.Columns.Fk_Professor).IsEqualTo(IDProfessor).
            And(DALIDENT.EmailEnviado.Columns.Programa).IsEqualTo(TipoPrograma).
            OrderDesc(DALIDENT.EmailEnviado.Columns.DataEnvio).ExecuteDataSet()

        'Preenche DTO
        For Each row As DataRow In ds.Tables(0).Rows
            Dim lstAnexosEmail As New List(Of DTOAnexoEmail)()
            lstAnexosEmail = Me.DaListaAnexosEmailEnviado(CInt(row("PK_EmailEnviado")))

            ' CStr turns the stored date into text using the current culture's format.
            Dim _dataEnvio = CStr(row("DataEnvio"))

            ' TipoPrograma and IDProfessor are taken from the arguments; the query filter
            ' guarantees they equal the row values.
            emailEnviado.Add(New DTOEmailEnviado( _
                CInt(row("PK_EmailEnviado")), _
                TipoPrograma, _
                CInt(row("FK_Turma")), _
                IDProfessor, _
                CInt(row("NIFProfessor")), _
                _dataEnvio, _
                CStr(row("EmailDe")), _
                CStr(row("EmailPara")), _
                CStr(row("Assunto")), _
                CStr(row("TextoEmail")), _
                CStr(row("NomeDestinatario")), _
                CBool(row("EnvioComSucesso")), _
                lstAnexosEmail))
        Next

        Return emailEnviado
    End Function

    ''' <summary>
    ''' Attachments are read through DALIMAGENS, a separate data access layer from the message rows
    ''' in DALIDENT.
    ''' </summary>
    Public Function DaListaAnexosEmailEnviado(IDEmailEnviado As Integer) As List(Of DTOAnexoEmail)
        Dim dtoAnexoEmail = New List(Of DTOAnexoEmail)()

        Dim ds As DataSet = DALIMAGENS.DB.Select().
            From(EmailEnviadoAnexo.Schema).
            Where(EmailEnviadoAnexo.Columns.Fk_EmailEnviado).IsEqualTo(IDEmailEnviado).ExecuteDataSet()

        'Preenche DTO
        For Each row As DataRow In ds.Tables(0).Rows
            Dim blbData As Byte() = Nothing

            ' A null blob leaves the attachment bytes as Nothing instead of failing the cast.
            If row("FicheiroAnexo") IsNot DBNull.Value Then
                blbData = CType(row("FicheiroAnexo"), Byte())
            End If

            dtoAnexoEmail.Add(New DTOAnexoEmail( _
                CInt(row("PK_EmailEnviadoAnexo")), _
                IDEmailEnviado, _
                CStr(row("NomeAnexo")), _
                blbData))
        Next

        Return dtoAnexoEmail
    End Function

    ''' <summary>
    ''' Copies a sent message into a deleted-mail record, stamped with who deleted it and from which
    ''' IP, then deletes the original. The archive is saved first, so if that save throws, nothing
    ''' is deleted.
    ''' </summary>
    Public Sub ApagarEmail(IDEmailEnviado As Integer, IDUtilizador As Integer, TipoUtilizador As String, EnderecoIP As String)
        Dim _email = New DALIDENT.EmailEnviado(IDEmailEnviado)
        Dim _anexosList = ""

        ' Only the attachment names are archived, joined with " | ", for example "a.pdf | b.jpg".
        ' The file contents are not kept.
        For Each anexo In DaListaAnexosEmailEnviado(IDEmailEnviado)
            If Trim(_anexosList) = "" Then
                _anexosList = anexo.Nome_Anexo
            Else
                _anexosList += " | " + anexo.Nome_Anexo
            End If
        Next

        ' Key 0 creates a new record, which Save inserts.
        Dim emailApagado = New EmailApagado(0)

        emailApagado.Fk_EmailEnviado = IDEmailEnviado
        emailApagado.Programa = _email.Programa
        emailApagado.Fk_Turma = _email.Fk_Turma
        emailApagado.Fk_Professor = _email.Fk_Professor
        emailApagado.NIFProfessor = _email.NIFProfessor
        emailApagado.DataEnvio = _email.DataEnvio
        emailApagado.EmailDe = _email.EmailDe
        emailApagado.EmailPara = _email.EmailPara
        emailApagado.Assunto = _email.Assunto
        emailApagado.TextoEmail = _email.TextoEmail
        emailApagado.NomeDestinatario = _email.NomeDestinatario
        emailApagado.EnvioComSucesso = _email.EnvioComSucesso
        emailApagado.Anexos = _anexosList
        ' The user, type and IP of the original sender are copied unchanged. The deleting user's
        ' details are stored in separate fields below.
        emailApagado.Fk_Utilizador = _email.Fk_Utilizador
        emailApagado.TipoUtilizador = _email.TipoUtilizador
        emailApagado.EnderecoIP = _email.EnderecoIP

        emailApagado.Fk_UtilizadorApagou = IDUtilizador
        emailApagado.TipoUtilizadorApagou = TipoUtilizador
        emailApagado.EnderecoIPApagou = EnderecoIP
        emailApagado.Save()

        ' Attachment rows are deleted by their message key before the message row itself.
        EmailEnviadoAnexo.Delete(EmailEnviadoAnexo.Columns.Fk_EmailEnviado, IDEmailEnviado)
        DALIDENT.EmailEnviado.Delete(IDEmailEnviado)
    End Sub

    ''' <summary>
    ''' Stores the message first and then each attachment. DataEnvio is set to the current time, not
    ''' taken from the DTO.
    ''' </summary>
    Public Sub GravaEmailEnviado(Email As DTOEmailEnviado, IDUtilizador As Integer, TipoUtilizador As String, EnderecoIP As String)
        Dim email_new = New DALIDENT.EmailEnviado(0)

        email_new.Programa = Email.Tipo_Programa
        email_new.Fk_Turma = Email.FK_Turma
        email_new.Fk_Professor = Email.FK_Professor
        email_new.NIFProfessor = Email.NIF_Professor
        email_new.DataEnvio = Date.Now
        email_new.EmailDe = Email.Email_De
        email_new.EmailPara = Email.Email_Para
        email_new.Assunto = Email.Assunto_Email
        email_new.TextoEmail = Email.Texto_Email
        email_new.NomeDestinatario = Email.Nome_Destinatario
        email_new.EnvioComSucesso = Email.Envio_Sucesso

        email_new.Fk_Utilizador = IDUtilizador
        email_new.TipoUtilizador = TipoUtilizador
        email_new.EnderecoIP = EnderecoIP

        ' The message must be saved before the loop, so that Pk_EmailEnviado holds the generated
        ' key the attachment rows point to.
        email_new.Save()

        For Each anexo In Email.Anexos_Email
            Dim anexo_new = New EmailEnviadoAnexo(0)

            anexo_new.Fk_EmailEnviado = email_new.Pk_EmailEnviado
            anexo_new.NomeAnexo = anexo.Nome_Anexo
            anexo_new.FicheiroAnexo = anexo.Ficheiro_Anexo
            anexo_new.Save()
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Overwrites the e-mail and mobile fields on both records as given, so blank arguments clear
    ''' the stored values.
    ''' </summary>
    Public Sub SaveEmailTelefAlunoEE(PKAluno As Integer, PKEE As Integer, EmailAluno As String, TelemAluno As String, EmailEE As String, TelemEE As String)

        Dim aluno = New IdentAluno(PKAluno)

        aluno.Email = EmailAluno
        aluno.Telemovel = TelemAluno
        aluno.Save()

        Dim ee = New EncarregadoEducacao(PKEE)

        ee.Email = EmailEE
        ee.Telemovel = TelemEE
        ee.Save()

    End Sub

    ''' <summary>
    ''' Returns an error text for an unknown minutes key; otherwise returns SendEmail's result (""
    ''' on success).
    ''' </summary>
    Public Function EnviaConvocatoriaAosProfsDaTurma(pkacta As Integer, smtp As String, login As String, pass As String, ssl As Boolean, porta As String) As String
        Dim acta = New EquipaPedagogicaActa(pkacta)

        ' IsNew means no record was loaded for this key. The text then reports the ID, for example
        ' " Ata inválida (ID=42)".
        If acta.IsNew Then Return " Ata inválida (ID={0})".FormatWith(pkacta)

        Dim professorSvc As New ProfessorWebServise()
        Dim utilSvc As New UtilService
        Dim emailsProfsTurma = professorSvc.GetListaEmailsProfsDaTurma(acta.Fk_Turma)

        '# Adicionar Email do Presidente do Conselho, caso nao seja um dos professores da turma
        Dim presidenteConselho = New DALIDENT.Professor(acta.Fk_Presidente)
        ' The council president is added only with a valid address that is not already in the
        ' list, so nobody is copied twice.
        If utilSvc.EmailValido(presidenteConselho.Email) AndAlso Not emailsProfsTurma.Contains(presidenteConselho.Email) Then
            emailsProfsTurma.Add(presidenteConselho.Email)
        End If

        '# Adicionar Email do Director de Turma/Secretario do Conselho, caso nao seja um dos professores da turma
        Dim secretarioConselho = New DALIDENT.Professor(acta.Fk_Secretario)
        If utilSvc.EmailValido(secretarioConselho.Email) AndAlso Not emailsProfsTurma.Contains(secretarioConselho.Email) Then
            emailsProfsTurma.Add(secretarioConselho.Email)
        End If

        Dim turma = New Turma(acta.Fk_Turma)
        Dim anoEscolar = New NomeAnoEscolar(turma.Fk_Ano)
        ' The class director's address serves as both sender and recipient; the teachers,
        ' president and secretary receive the notice as BCC.
        Dim director = New DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma)

        ' The year and class designations are joined with "º ". For example, year "7" and class
        ' "B" give "do 7º B".
        Dim texto = "Convocam-se os senhores Professores do Conselho de Turma do " & anoEscolar.Designacao & "º " & turma.Designacao & " para uma reunião a realizar no dia " & acta.Data.ToShortDateString() & ", pelas " & acta.Hora & " horas, com a seguinte ordem de trabalhos:" & vbNewLine & vbNewLine

        Dim ordemTrabalhosCollection = New EquipaPedagogicaActasOrdemTrabalhoCollection().Where(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, acta.Pk_EquipaPedagogicaActas).Load()
        ' Agenda items are numbered from 1 in the order the collection loads them, for example "1
        ' - Abertura" on its own line.
        Dim num = 1
        For Each OrdemTrabalho As EquipaPedagogicaActasOrdemTrabalho In ordemTrabalhosCollection
            texto += num & " - " & OrdemTrabalho.OrdemTrabalhos & vbNewLine
            num += 1
        Next

        '## Programa que envia a convocatoria para os Profs.
        Return SendEmail(smtp, login, pass, "Reunião Conselho de Turma", director.Email, director.Email, texto, ssl, porta, emailsProfsTurma)
    End Function

End Class
End Namespace
