Imports System.IdentityModel.Tokens
Imports System.Security.Claims
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarDal.Security
Imports MilaLia.Core.Enums
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Notificacoes.DAL.Services
Imports MilaLia.Utilizadores.Api.Contracts
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MembershipRolesProfiles.PasswordSecurity
Imports SubSonic

Partial Public Class UtilzadoresService

    ''' <summary>
    ''' Sends one message using the SMTP settings of the configuration row whose Fk_Escola is 1.
    ''' EmailService.Send returns a text that is blank on success, so a blank text gives a valid
    ''' result and any other text becomes the failure message. An exception is caught and its full
    ''' text is returned as not valid, so callers never see it thrown.
    ''' </summary>
    Private Shared Function TryEnviarEmail(emailsTo() As String, assunto As String, body As String) As ValidationResult
        Dim emailService As String
        Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
        Try
            Dim smtpService As New EmailService()
            emailService = smtpService.Send(config.Smtp, config.LoginSMTP, config.PasswSMTP, CInt(config.PortaSMTP), config.SMTPEnableSSL, assunto, body, emailsTo)
            Return New ValidationResult(String.IsNullOrWhiteSpace(emailService), emailService)
        Catch ex As Exception
            Return ValidationResult.NotValidResult(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The login doubles as the recipient address, and the two placeholders are filled with the
    ''' login and then the password.
    ''' </summary>
    Public Shared Function EnviarDadosCriacaoAcessoPorEmail(login As String, password As String) As ValidationResult
        ''send mail.
        Dim assunto = "Criação de acesso"
        Dim body As String = "<p>Foi criado um acesso ao Inovar Consulta/app para si:</p>" & "<p><b>Login:</b> {0}</p>" & "<p><b>Password:</b> {1}</p>"
        body = String.Format(body, login, password)
        Return TryEnviarEmail({login}, assunto, body)
    End Function

    ''' <summary>
    ''' Reseta a pass de acesso do utilzador externo
    ''' </summary>
    ''' <param name="login">Login do utilizador externo</param>
    ''' <param name="password">Password de acesso do utilzador externo</param>
    ''' <param name="iniciaProcessoRecuperacao">Indica se o método deve enviar um link para o email 
    ''' do utilizador externo de forma a permitir alterar a atual password de acesso</param>
    Public Shared Function ResetPass(login As String,
                                     password As String,
                                     iniciaProcessoRecuperacao As Boolean,
                                     user As String,
                                     ip As String) As MensagensExternalAuth

        ' Zero means no active user has this login, so nothing is changed and NaoAuthorizado is
        ' returned.
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        If idUtilizador = 0 Then Return MensagensExternalAuth.NaoAuthorizado

        Dim result As Boolean = False
        Dim saldedHash As String = ""
        Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

        ' If hashing throws, result stays False and the hash stays empty, so the final check
        ' refuses the change.
        Try
            saldedHash = PasswordStorage.CreateHash(password)
            result = True
        Catch ex As Exception
            result = False
        End Try

        ' With recovery requested, a fresh GUID token is mailed as a link to the createAcesso
        ' route of the consulta app's address. The token is saved only after the mail goes out. A
        ' failed send clears result, so the new password is not stored either.
        If iniciaProcessoRecuperacao Then
            Dim req As New RequestAccessToken
            req.Token = Guid.NewGuid.ToString()
            req.Email = login
            req.Ativo = True
            req.ResetPassword = True
            Dim esc = (New EscolaService()).Get_DadosEscola(1)
            Dim AppUrl = MilaLia.Core.Shared.AppItem.Inovar_Consulta_Apps
            ' Uses the URL of the first address whose AppId is the consulta app, among those the
            ' endpoint service lists for it.
            Dim _url = (galnevex.endpoint.api.LigacoesAutoService.GetEnderecos(AppUrl)).lEnderecos.FirstOrDefault(Function(x) x.AppId = AppUrl).URL
            Dim confirmEmailUrl = _url & "/api/schoolapp/createAcesso/" & req.Token
            Dim assunto = "Pedido de recuperação de senha de acesso (" & esc.NomeImpressao & ")"
            Dim body As String = "Foi feito um pedido de alteração da senha de acesso ao Inovar Consulta/app " &
                                "para este endereço de correio eletrónico. Para concluir o processo, clique " &
                                "<a href=""" & confirmEmailUrl & """>(aqui)</a>."

            Dim emailResponse = TryEnviarEmail({login}, assunto, body)

            If Not (emailResponse.IsValid) Then
                result = False
            Else
                GalmelioDal.DataAcessFactorys.RequestAccessTokenFactory.Save(req)
            End If
        End If

        ' The clear Password column is emptied and only the salted hash is kept. The save carries
        ' an audit context built from user and ip.
        If result AndAlso Not (String.IsNullOrEmpty(saldedHash)) Then
            Dim utExt As New InovarDal.DALIDENT.UtilizadorExterno(idUtilizador)
            utExt.Password = String.Empty
            utExt.SaltedHash = saldedHash
            utExt.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Return MensagensExternalAuth.Authorizado
        Else
            Return MensagensExternalAuth.NaoAuthorizado
        End If
    End Function

    ''' <summary>
    ''' True when an active user holds the login, because IDUtilizadorLogin matches only active
    ''' users. An inactive user's login therefore reads as free.
    ''' </summary>
    Public Shared Function LoginEmUso(login As String) As Boolean
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        Return idUtilizador > 0
    End Function
    ''' <summary>
    ''' A login already in use yields LoginJaInesistente, and a free one yields Authorizado.
    ''' </summary>
    Public Shared Function UserState(login As String) As MensagensExternalAuth
        If LoginEmUso(login) Then Return MensagensExternalAuth.LoginJaInesistente

        Return MensagensExternalAuth.Authorizado
    End Function
    ''' <summary>
    ''' Copies the user's app and consulta permissions onto its link to the student with processo.
    ''' The link is loaded by utilizador.IDRelacao before being changed.
    ''' </summary>
    Public Shared Function AssociaUtilizadorAluno(utilizador As UtilizadorExterno, processo As Integer, user As String, ip As String) As Boolean
        ''PodeConsultar
        ''PodeJustificarFaltas
        ''RecebeMenssagens
        ''Fk_UtilizadorExterno
        ''Fk_Parentesco
        ''Processo
        ''ID: Pk_RelacaoUtilizadorExternoAluno
        Dim relacao As New RelacaoUtilizadorExternoAluno(utilizador.IDRelacao)
        relacao.Fk_UtilizadorExterno = utilizador.ID
        relacao.Fk_Parentesco = utilizador.IDParentesco
        relacao.Processo = processo
        relacao.PodeConsultar = utilizador.PodeConsultarApp
        relacao.PodeJustificarFaltas = utilizador.PodeJustificarFaltasApp
        relacao.RecebeInfoEE = utilizador.RecebeInfoEE
        relacao.RecebeMenssagens = utilizador.RecebeMenssagensApp

        relacao.PodeConsultarConsulta = utilizador.PodeConsultarConsulta
        relacao.RecebeMensagensConsulta = utilizador.RecebeMenssagensConsulta
        relacao.JustificaFaltasConsulta = utilizador.PodeJustificarFaltasConsulta
        relacao.MesmaInfoEEConsulta = utilizador.MesmaInfoEEConsulta
        relacao.MesmaInfoEEApp = utilizador.MesmaInfoEEApp
        relacao.FaturacaoDisponivelConsulta = utilizador.FaturacaoConsulta
        relacao.FaturacaoDisponivelApp = utilizador.FaturacaoApp
        ' InovarSigeDisponivelApp is copied from the user only when the user is not the guardian
        ' and its kinship key is not 12. Otherwise the link keeps the value it was loaded with.
        If utilizador.IsEE OrElse (utilizador.IDParentesco = 12) Then
        Else
            relacao.InovarSigeDisponivelApp = utilizador.InovarSigeApp
        End If


        ' Saves only when some column changed, then writes the link's key back into
        ' utilizador.IDRelacao. A later call with the same object therefore loads and updates that
        ' row. The function returns True in every case.
        If relacao.IsDirty Then relacao.Save(UtilService.BuildBySubSonic(user, ip, 50))
        utilizador.IDRelacao = relacao.Pk_RelacaoUtilizadorExternoAluno
        Return True
    End Function

    ''' <summary>
    ''' Gives the processos of the students this login may consult in the app. An unknown or
    ''' inactive login gives id 0, which is queried like any other id.
    ''' </summary>
    Public Shared Function DaAlunoDoLoginAutorizadosAPP(login As String) As List(Of Integer)
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        Return DaAlunosUtilizadorAutorizadosAPP(idUtilizador)
    End Function

    ''' <summary>
    ''' Reads the processo of each link of the user whose PodeConsultar is non-zero and passes that
    ''' column through Distinct, so a student linked twice appears once.
    ''' </summary>
    Private Shared Function DaAlunosUtilizadorAutorizadosAPP(idUtilizador As Integer) As List(Of Integer)
        Dim resultList = DB.Select(RelacaoUtilizadorExternoAluno.Columns.Processo).
                      From(RelacaoUtilizadorExternoAluno.Schema).
                      Where(RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno).IsEqualTo(idUtilizador).
                      And(RelacaoUtilizadorExternoAluno.Columns.PodeConsultar).IsNotEqualTo(0).
                      ExecuteDataSet.Tables(0).Distinct(RelacaoUtilizadorExternoAluno.Columns.Processo)

        Return resultList

    End Function


    ''' <summary>
    ''' Same as DaAlunoDoLoginCompleto, but keeps only the links whose PodeConsultar is set.
    ''' </summary>
    Public Shared Function DaAlunoDoLoginCompletoAutorizadoAPP(login As String) As List(Of UtilizadorExterno)
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        Return DaAlunosUtilizadorCompleto(idUtilizador, True)
    End Function


    ''' <summary>
    ''' Gives the processos of every student linked to the login, whatever the link's permissions.
    ''' </summary>
    Public Shared Function DaAlunoDoLogin(login As String) As List(Of Integer)
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        Return DaAlunosUtilizador(idUtilizador)
    End Function

    Public Shared Function DaAlunoDoLoginCompleto(login As String) As List(Of UtilizadorExterno)
        Dim idUtilizador As Integer = IDUtilizadorLogin(login)

        Return DaAlunosUtilizadorCompleto(idUtilizador)
    End Function

    ''' <summary>
    ''' Same query as DaAlunosUtilizadorAutorizadosAPP, without the PodeConsultar filter.
    ''' </summary>
    Private Shared Function DaAlunosUtilizador(idUtilizador As Integer) As List(Of Integer)
        Dim resultList = DB.Select(RelacaoUtilizadorExternoAluno.Columns.Processo).
                       From(RelacaoUtilizadorExternoAluno.Schema).
                       Where(RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno).IsEqualTo(idUtilizador).
                       ExecuteDataSet.Tables(0).Distinct(RelacaoUtilizadorExternoAluno.Columns.Processo)

        Return resultList

    End Function

    ''' <summary>
    ''' Keeps every link of the user, not only those allowed in the app.
    ''' </summary>
    Private Shared Function DaAlunosUtilizadorCompleto(idUtilizador As Integer) As List(Of UtilizadorExterno)
        Return DaAlunosUtilizadorCompleto(idUtilizador, False)
    End Function

    ''' <summary>
    ''' Builds one UtilizadorExterno per link of the user, joined to the user's login and the
    ''' kinship description. The inner joins drop any link whose user or kinship row is missing.
    ''' </summary>
    Private Shared Function DaAlunosUtilizadorCompleto(idUtilizador As Integer, apenasAutorizadosAPP As Boolean) As List(Of UtilizadorExterno)
        Dim result As New List(Of UtilizadorExterno)

        Dim q = DB.Select(RelacaoUtilizadorExternoAluno.Columns.Processo,
                          InovarDal.DALIDENT.UtilizadorExterno.Columns.Login,
                          RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno,
                          RelacaoUtilizadorExternoAluno.Columns.PodeConsultar,
                          RelacaoUtilizadorExternoAluno.Columns.Fk_Parentesco,
                          RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno,
                          RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas,
                          RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens,
                          RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE,
                          RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta,
                          RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta,
                          RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta,
                          RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta,
                          RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp,
                          RelacaoUtilizadorExternoAluno.Columns.InovarSigeDisponivelApp,
                          Parentesco.Columns.Pk_Parentesco,
                          Parentesco.Columns.Descricao).
                      From(RelacaoUtilizadorExternoAluno.Schema).
                      InnerJoin(InovarDal.DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).
                      InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).
                      Where(RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno).IsEqualTo(idUtilizador)

        ' The filter is added to the query before it runs, so it narrows the rows read rather than
        ' the built list.
        If apenasAutorizadosAPP Then
            q.And(RelacaoUtilizadorExternoAluno.Columns.PodeConsultar).IsNotEqualTo(0)
        End If

        Dim dt = q.ExecuteDataSet.Tables(0)

        ' A missing or null column falls back to the default passed to Try, which is 0, "" or
        ' False.
        For Each dr As DataRow In dt.Rows
            result.Add(New UtilizadorExterno With {
                           .ID = dr.Try(RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno, 0),
                           .Login = dr.Try(InovarDal.DALIDENT.UtilizadorExterno.Columns.Login, ""),
                           .IDParentesco = dr.Try(RelacaoUtilizadorExternoAluno.Columns.Fk_Parentesco, 0),
                           .IDRelacao = dr.Try(RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno, 0),
                           .Processo = dr.Try(RelacaoUtilizadorExternoAluno.Columns.Processo, 0),
                           .PodeConsultarApp = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeConsultar, False),
                           .PodeJustificarFaltasApp = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas, False),
                           .RecebeMenssagensApp = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, False),
                           .PodeConsultarConsulta = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta, False),
                           .RecebeMenssagensConsulta = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, False),
                           .PodeJustificarFaltasConsulta = dr.Try(RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta, False),
                           .MesmaInfoEEConsulta = dr.Try(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, False),
                           .MesmaInfoEEApp = dr.Try(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, False),
                           .RecebeInfoEE = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE, False),
                           .Parentesco = dr.Try(Parentesco.Columns.Descricao, ""),
                           .InovarSigeApp = dr.Try(RelacaoUtilizadorExternoAluno.Columns.InovarSigeDisponivelApp, False)
                           })

        Next
        Return result
    End Function

    ''' <summary>
    ''' Maps each kinship key to its description and queries the database on every call. The
    ''' Parentesco property, DeleteRelacao and GetListaUtilizadorComLigacaoAluno look descriptions
    ''' up in this map.
    ''' </summary>
    Public Shared Function DaParentescos() As Dictionary(Of Integer, String)
        Return DB.Select(Parentesco.Columns.Pk_Parentesco,
                         Parentesco.Columns.Descricao).
                             From(Parentesco.Schema).
                             ExecuteDataSet.Tables(0).ToDictionary(
                                   Parentesco.Columns.Pk_Parentesco,
                                   Parentesco.Columns.Descricao
                          )
    End Function

    ''' <summary>
    ''' Lists every external user linked to the student with processo, whatever its permissions,
    ''' with login, kinship and every app and consulta flag. Unlike the overload that takes
    ''' pkMatricula, it leaves IsEE and PK_EE unset.
    ''' </summary>
    Public Shared Function DaUtilizadorsAlunos(processo As Integer) As List(Of UtilizadorExterno)
        Dim result As New List(Of UtilizadorExterno)
        Dim dt = DB.Select(RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno,
                           RelacaoUtilizadorExternoAluno.Columns.Processo,
                           RelacaoUtilizadorExternoAluno.Columns.PodeConsultar,
                           RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas,
                           RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens,
                           RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE,
                           RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta,
                           RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta,
                           RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta,
                           RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta,
                           RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp,
                           RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta,
                           RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelApp,
                           RelacaoUtilizadorExternoAluno.Columns.InovarSigeDisponivelApp,
                           InovarDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno,
                           InovarDal.DALIDENT.UtilizadorExterno.Columns.Login,
                           Parentesco.Columns.Pk_Parentesco,
                           Parentesco.Columns.Descricao).
                       From(RelacaoUtilizadorExternoAluno.Schema).
                       InnerJoin(InovarDal.DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).
                       InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).
                       Where(RelacaoUtilizadorExternoAluno.Columns.Processo).IsEqualTo(processo).
                       ExecuteDataSet.Tables(0)

        ' Unlike DaAlunosUtilizadorCompleto, this loop also reads the two billing flags, so the
        ' objects built here carry them.
        For Each dr As DataRow In dt.Rows
            Dim PodeConsultarApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeConsultar, False)
            Dim PodeJustificarFaltasApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas, False)
            Dim RecebeMenssagensApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, False)
            Dim RecebeInfoEE As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE, False)
            Dim IDUE As Integer = dr.Try(InovarDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno, 0)
            Dim login As String = dr.Try(InovarDal.DALIDENT.UtilizadorExterno.Columns.Login, "")
            Dim IDparentesco As Integer = dr.Try(Parentesco.Columns.Pk_Parentesco, 0)
            Dim descricaoParentesco As String = dr.Try(Parentesco.Columns.Descricao, "")
            Dim IDRelacao As Integer = dr.Try(RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno, 0)

            Dim PodeConsultarConsulta As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta, False)
            Dim RecebeMenssagensConsulta As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, False)
            Dim PodeJustificarFaltasConsulta As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta, False)
            Dim MesmaInfoEEConsulta As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, False)
            Dim MesmaInfoEEApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, False)
            Dim FaturacaoConsulta As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta, False)
            Dim FaturacaoApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelApp, False)
            Dim InovarSigeApp As Boolean = dr.Try(RelacaoUtilizadorExternoAluno.Columns.InovarSigeDisponivelApp, False)

            result.Add(New UtilizadorExterno With {
                           .Login = login,
                           .PodeConsultarApp = PodeConsultarApp,
                           .PodeConsultarConsulta = PodeConsultarConsulta,
                           .PodeJustificarFaltasApp = PodeJustificarFaltasApp,
                           .PodeJustificarFaltasConsulta = PodeJustificarFaltasConsulta,
                           .RecebeMenssagensApp = RecebeMenssagensApp,
                           .RecebeMenssagensConsulta = RecebeMenssagensConsulta,
                           .MesmaInfoEEApp = MesmaInfoEEApp,
                           .MesmaInfoEEConsulta = MesmaInfoEEConsulta,
                           .RecebeInfoEE = RecebeInfoEE,
                           .ID = IDUE,
                           .IDParentesco = IDparentesco,
                           .Parentesco = descricaoParentesco,
                           .IDRelacao = IDRelacao,
                           .FaturacaoConsulta = FaturacaoConsulta,
                           .FaturacaoApp = FaturacaoApp,
                           .InovarSigeApp = InovarSigeApp
                    })
        Next

        Return result
    End Function

End Class
