' Groups password handling for Membership users. GeneratePasswordsAndSendEmail gives each listed
' user a new GUID password and logs the batch. It then passes the user-to-password map to
' SendEmailsGerarPasswords, which mails each user and writes a second log entry with any failures.
' ValidatePassword gathers broken rules into a PasswordValidationResult, which is valid only while
' no message has been added. Three helpers send one message through the SMTP settings of three
' different configuration records keyed by 1, and CriaAlertaExpiracaoPassword lets the alerts
' service suppress a repeat alert on the same day.
Imports System.Web.Security
Imports InovarDal

#Region "PASSWORD SERVICE"

Public Class PasswordValidationResult

    ''' <summary>
    ''' Starts empty for each instance, so a fresh result is valid until AddError is called.
    ''' </summary>
    Public Property ErrorList As New List(Of String)

    Public Sub AddError(erro As String)
        Me.ErrorList.Add(erro)
    End Sub

    Public Function IsValid() As Boolean
        Return Not Me.ErrorList.Any()
    End Function

    Public Function GetErrorsToString() As String
        Return Me.GetErrorsToString(Environment.NewLine)
    End Function

    ''' <summary>
    ''' Joins messages in the order they were added. With no errors it returns an empty string.
    ''' </summary>
    Public Function GetErrorsToString(separator As String) As String
        Return String.Join(separator, Me.ErrorList.ToArray)
    End Function

End Class

Public Class PasswordService

#Region "PUBLIC CONTROLS"

    Public Shared Sub GeneratePasswordsAndSendEmail(users As List(Of MembershipUser), user As String, ip As String)

        ' Nothing or an empty list returns before any password change, log entry or email.
        If users Is Nothing OrElse Not users.Any() Then
            Exit Sub
        End If

        Dim isEncriptacao As Boolean = New GLOBAL_.UtilizadorService().VerificaEncriptacao()

        Dim dic = New Dictionary(Of MembershipUser, String)
        ' A single administration object, built on the EnsinoBasico connection string, performs
        ' every password change in the loop.
        Dim userAdmin = New MembershipRolesProfiles.UserAdministration(MilaLia.Core.SQL.GetConnectionString(MilaLia.Core.Shared.BdItem.EnsinoBasico), Membership.ApplicationName, 1)
        For Each utilizador In users
            ' A GUID string has 36 characters, four of them hyphens. It therefore meets a length
            ' minimum up to 36 and a non-alphanumeric minimum up to four, but it is never checked
            ' with ValidatePassword.
            Dim pass As String = Guid.NewGuid().ToString()
            userAdmin.ChangePassword(utilizador.UserName, pass)
            ' Keys are the user objects themselves. If the same object appears twice in the list,
            ' Add throws after the second password change and before any log entry or email.
            dic.Add(utilizador, pass)
        Next

        Dim log = New EnsinoBasico.LogService(user, ip)
        ' The batch is logged before any email goes out. Each user is written as name followed by
        ' provider key in parentheses, joined by commas.
        log.SetLog("1AF5AF86-C4EB-49A9-BEAC-0C794C9F02E8", "Geração de passwords em massa.", String.Join(",", users.Select(Function(x) x.UserName & " (" & x.ProviderUserKey & ")")))

        ' The same log instance later records the email outcome.
        SendEmailsGerarPasswords(dic, log)

    End Sub

    ''' <summary>
    ''' Checks a new password against the rules of the configured Membership provider: its minimum
    ''' length, its minimum number of characters that are neither letters nor digits, and its
    ''' strength expression when it has one. Each broken rule adds one message.
    ''' </summary>
    Public Shared Function ValidatePassword(password As String) As PasswordValidationResult
        Dim result As New PasswordValidationResult
        ' Nothing is treated as empty, so neither Count nor IsMatch receives a null, and the
        ' length rule fails whenever the minimum is above zero.
        Dim pw As String = If(password, "")

        If pw.Length < Membership.MinRequiredPasswordLength Then
            result.AddError(String.Format("A password deve ter pelo menos {0} caracteres.", Membership.MinRequiredPasswordLength))
        End If
        ' Spaces and punctuation both count here. For example, "abc12!" has one such character, so
        ' a minimum of 2 adds this message.
        If pw.Count(Function(c) Not Char.IsLetterOrDigit(c)) < Membership.MinRequiredNonAlphanumericCharacters Then
            result.AddError(String.Format("A password deve ter pelo menos {0} caracteres que não sejam letras nem algarismos.", Membership.MinRequiredNonAlphanumericCharacters))
        End If
        If Not String.IsNullOrEmpty(Membership.PasswordStrengthRegularExpression) AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(pw, Membership.PasswordStrengthRegularExpression) Then
            result.AddError("A password não cumpre as regras de segurança definidas.")
        End If

        Return result
    End Function

#End Region

#Region "PRIVATE CONTROLS"

    Private Shared Sub SendEmailsGerarPasswords(dic As Dictionary(Of MembershipUser, String), log As EnsinoBasico.LogService)

        'Configuracao Galmelio Alunos
        Dim EmailService = New EMAIL.EmailService
        ' The sending account comes from school record 1, and the SMTP settings come from that
        ' school's configuration row.
        Dim alunos_escola = New DALIDENT.Escola(DALIDENT.Escola.Columns.Pk_Escola, 1)
        Dim alunos_Configuracao = New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, alunos_escola.Pk_Escola)

        Dim assunto As String = "Alteração de password no sistema Galmelio"
        Dim templateTexto As String = "A sua password de acesso aos programas Galmelio foi regenerada, pelo que a anterior se encontra inativa." & Environment.NewLine & "Para aceder deve utilizar a seguinte password: {0}."

        Dim erros As New List(Of String)

        ' Fetched once before the loop. Its two items fill the same two positions in every send.
        Dim pes_NomeAmigavel = New EMAIL.EmailService().Get_EmailNomeAmigavel_EmailRespondPara

        For Each kvp In dic

            ' The template's {0} takes the generated password, so messages differ only in that
            ' value.
            Dim msg = String.Format(templateTexto, kvp.Value)

            Try
                ' A non-empty returned string is recorded like an exception. Either way the loop
                ' moves on to the next user.
                Dim erroEMAIL = EmailService.SendEmail(alunos_Configuracao.Smtp, alunos_Configuracao.LoginSMTP, alunos_Configuracao.PasswSMTP, assunto, alunos_escola.Email, kvp.Key.Email, msg, alunos_Configuracao.SMTPEnableSSL, alunos_Configuracao.PortaSMTP, pes_NomeAmigavel.Item1, pes_NomeAmigavel.Item2, Nothing)
                If Not String.IsNullOrEmpty(erroEMAIL) Then
                    erros.Add(FormatErroEmail(kvp.Key.Email, erroEMAIL))
                End If
            Catch ex As Exception
                erros.Add(FormatErroEmail(kvp.Key.Email, ex.Message))
            End Try

        Next

        ' Always written, even with no failures, in which case it is just "Erros:". Each failure
        ' reads "address:message;" and failures are joined by commas.
        Dim log_eventList = "Erros:" & String.Join(",", erros)
        log.SetLog("4236997E-036D-4F5F-AFF0-B82B4EC0AB5C", "Envio de emails - Geração de passwords em massa.", log_eventList)

    End Sub

    ''' <summary>
    ''' Envia email a partir da conta do galmelio alunos
    ''' </summary>    
    Public Shared Function SendEmailFromGalmelioAlunos(destEmail As String, assunto As String, msg As String) As String

        'Configuracao Galmelio Alunos
        Dim emailService = New EMAIL.EmailService
        ' Same account lookup as the bulk send, so single messages leave from the same sender.
        Dim alunos_escola = New DALIDENT.Escola(DALIDENT.Escola.Columns.Pk_Escola, 1)
        Dim alunos_Configuracao = New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, alunos_escola.Pk_Escola)

        Dim pesEmailService = New EMAIL.EmailService()
        Dim pesNomeAmigavel = pesEmailService.Get_EmailNomeAmigavel_EmailRespondPara

        Return emailService.SendEmail(alunos_Configuracao.Smtp, alunos_Configuracao.LoginSMTP, alunos_Configuracao.PasswSMTP, assunto, alunos_escola.Email, destEmail, msg, alunos_Configuracao.SMTPEnableSSL, alunos_Configuracao.PortaSMTP,
                                      pesNomeAmigavel.Item1, pesNomeAmigavel.Item2, Nothing)

    End Function

    ''' <summary>
    ''' Envia email a partir da conta do galmelio pessoal
    ''' </summary>    
    Public Shared Function SendEmailFromGalmelioPessoal(destEmail As String, assunto As String, msg As String) As String

        Dim emailService = New EMAIL.EmailService
        ' Configuration and school records with id 1 supply the server, credentials, sender, port,
        ' alternate sender and reply-to values.
        Dim pessoal_Configuracao = New DALPESSOAL.Config(1)
        Dim pessoal_Escola = New DALPESSOAL.Escola(1)

        Return emailService.SendEmail(pessoal_Configuracao.Smtp, pessoal_Configuracao.LoginContaMail, pessoal_Configuracao.PasswContaMail, assunto,
                                      pessoal_Escola.Email, destEmail, msg, pessoal_Configuracao.AutenticacaoMail, pessoal_Configuracao.PortaSMTP, pessoal_Configuracao.RemetenteAlternativoEmail, pessoal_Configuracao.EmailResponderPara, Nothing)

    End Function

    ''' <summary>
    ''' Envia email a partir da conta do galmelio contabilidade
    ''' </summary>    
    Public Shared Function SendEmailFromGalmelioContabilidade(destEmail As String, assunto As String, msg As String) As String

        Dim emailService = New EMAIL.EmailService
        ' Accounting configuration and school records with id 1 supply the settings, including
        ' their own sender and reply-to addresses.
        Dim contabConfigEmail = New ContabilidadeDAL.DALContab.D_Configuracao(1)
        Dim contabEscola = New ContabilidadeDAL.DALContab.D_Escola(1)

        Return emailService.SendEmail(contabConfigEmail.SMTP, contabConfigEmail.LoginSMTP, contabConfigEmail.PasswordSMTP, assunto, contabEscola.Email, destEmail, msg, contabConfigEmail.SMTPEnableSSL, contabConfigEmail.PortaSMTP,
                                      contabConfigEmail.EmailRemetente, contabConfigEmail.EmailResponderPara, Nothing)

    End Function

    Private Shared Function FormatErroEmail(email As String, erro As String) As String
        ' For example, email "x" and error "y" give "x:y;".
        Return email & ":" & erro & ";"
    End Function

    Public Shared Function CriaAlertaExpiracaoPassword(emailDest As String, daysToExpire As Integer) As Boolean

        Dim assunto As String = "Definir nova password de acesso"
        Dim template As String = "A sua password expirará em {0} dia(s), pelo que deve ser configurada uma nova entretanto. " & Environment.NewLine & "Para fazê-lo clicar no ícone ""Dados do utilizador"", que se encontra no topo esquerdo do cabeçalho da aplicação e, de seguida, no botão ""Alterar password""."
        ' Only {0} is filled, and the doubled quotes are literal quote marks. For example, 3 gives
        ' "expirará em 3 dia(s)".
        template = String.Format(template, daysToExpire)

        Dim serv = New GLOBAL_.Alertas.AlertasService
        ' The check is keyed by recipient and subject, and the subject is fixed. A second call for
        ' the same address on the same day therefore creates nothing, whatever daysToExpire is.
        Dim existeJaAlerta As Boolean = serv.JaEnviamosAlertasHojePara(emailDest, assunto)

        If Not existeJaAlerta Then
            serv.CriaAlertaManual(emailDest, assunto, template)
            ' True means this call created the alert, and False means one already existed for
            ' today.
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class

#End Region
