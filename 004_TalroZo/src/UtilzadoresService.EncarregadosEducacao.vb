' Handles external users linked to students by processo: it lists their per-link permissions,
' resolves logins and ids, collects emails for guardian notices, removes a link after logging it,
' and checks whether an email belongs to a student's encarregado de educação. The guardian is
' always found from an enrolment (matrícula), and login comparisons against the guardian's primary
' and institutional emails ignore letter case. It also reads and creates password-change token
' rows, loads the school configuration and asks a remote REST endpoint whether a school's nif has
' app access. Every method is Shared and keeps no state between calls.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports RestSharp

Partial Public Class UtilzadoresService



    ''' <summary>
    ''' Do alunos do EE que são utilizadores externos: Da utilizadores com permissões
    ''' </summary>
    Public Shared Function DaUtilizadorsAlunos(processo As Integer, aplicacaoOrigem As MilaLia.Core.Shared.AppItem, pkMatricula As Integer) As List(Of UtilizadorExterno)
        ' Gets one entry per relation row returned, so a user linked more than once to the same
        ' processo appears once per link.
        Dim lista As New List(Of UtilizadorExterno)
        ' The inner joins drop any relation whose external user or parentesco row is missing. Only
        ' relation rows whose Processo equals the argument are read.
        Dim dt As DataTable = DALIDENT.DB.Select(
                DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Processo,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeConsultar,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelApp,
                                                DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta,
                                                 DALIDENT.RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta,
                                                 DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno,
                                                 DALIDENT.UtilizadorExterno.Columns.Login,
                                                 DALIDENT.Parentesco.Columns.Pk_Parentesco,
                                                 DALIDENT.Parentesco.Columns.Descricao).From(DALIDENT.RelacaoUtilizadorExternoAluno.Schema).InnerJoin(DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, DALIDENT.RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).InnerJoin(DALIDENT.Parentesco.Pk_ParentescoColumn, DALIDENT.RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).Where(DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Processo).IsEqualTo(processo).ExecuteDataSet.Tables(0)

        ' Guardian data comes from pkMatricula, not from processo, and the two are not checked
        ' against each other. It is fetched once per call and is Nothing when no guardian data
        ' exists, which leaves every row flagged as non-guardian.
        Dim emailENC = GetEncEdu_PkEE_Email_EmailInst(pkMatricula, aplicacaoOrigem)
        Dim pkEE As Integer

        ' eEE and pkEE are declared outside the loop, so they must be reset for each row.
        Dim eEE As Boolean
        For Each dr As DataRow In dt.Rows
            ' Each flag takes the False default given to Try when the column cannot be read.
            Dim PodeConsultarApp As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeConsultar, False)
            Dim PodeJustificarFaltasApp As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas, False)
            Dim RecebeMenssagensApp As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, False)
            Dim RecebeInfoEE As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE, False)
            Dim MesmaInfoEEApp As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, False)
            Dim FaturacaoApp As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelApp, False)
            ' The Consulta flags are stored in properties named like the App ones. The column
            ' names differ from the property names here, as with JustificaFaltasConsulta going
            ' into PodeJustificarFaltasConsulta, and FaturacaoDisponivelApp and
            ' FaturacaoDisponivelConsulta going into FaturacaoApp and FaturacaoConsulta.
            Dim PodeConsultarConsulta As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta, False)
            Dim PodeJustificarFaltasConsulta As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta, False)
            Dim RecebeMenssagensConsulta As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, False)
            Dim MesmaInfoEEConsulta As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, False)
            Dim FaturacaoConsulta As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta, False)

            Dim IDUE As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno, 0)
            ' The login is compared as an email address. Its "" default keeps the Equals call
            ' below from running on Nothing.
            Dim UtilizadorExternoEmail As String = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.UtilizadorExterno.Columns.Login, "")
            Dim IDParentesco As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.Parentesco.Columns.Pk_Parentesco, 0)
            Dim Parentesco As String = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.Parentesco.Columns.Descricao, "")
            Dim IDRelacao = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno, 0)

            ' Without this reset, a guardian match on an earlier row would carry over to later
            ' rows.
            eEE = False
            pkEE = 0
            ' A match on either the guardian's email (Item2) or institutional email (Item3) marks
            ' the row. Logins that differ only in letter case match, but surrounding spaces are
            ' not trimmed here, unlike in IsEE_ByProcesso and IsEE.
            If emailENC IsNot Nothing AndAlso
               (UtilizadorExternoEmail.Equals(emailENC.Item2, StringComparison.OrdinalIgnoreCase) OrElse
               UtilizadorExternoEmail.Equals(emailENC.Item3, StringComparison.OrdinalIgnoreCase)) Then
                eEE = True
                ' PK_EE stays 0 for rows that are not the guardian, so callers can tell the two
                ' apart by IsEE or by a non-zero PK_EE.
                pkEE = emailENC.Item1
            End If


            lista.Add(
                New UtilizadorExterno With {
                    .Login = UtilizadorExternoEmail,
                    .PodeConsultarApp = PodeConsultarApp,
                    .PodeJustificarFaltasApp = PodeJustificarFaltasApp,
                    .RecebeMenssagensApp = RecebeMenssagensApp,
                    .RecebeInfoEE = RecebeInfoEE,
                    .MesmaInfoEEApp = MesmaInfoEEApp,
                    .FaturacaoApp = FaturacaoApp,
                    .PodeConsultarConsulta = PodeConsultarConsulta,
                    .PodeJustificarFaltasConsulta = PodeJustificarFaltasConsulta,
                    .RecebeMenssagensConsulta = RecebeMenssagensConsulta,
                    .MesmaInfoEEConsulta = MesmaInfoEEConsulta,
                    .FaturacaoConsulta = FaturacaoConsulta,
                    .ID = IDUE,
                    .IDParentesco = IDParentesco,
                    .Parentesco = Parentesco,
                    .IDRelacao = IDRelacao,
                    .IsEE = eEE,
                    .PK_EE = pkEE
                })
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Returns the guardian's primary key and email, or Nothing when the enrolment lookup returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetEncEdu_PkEE_Email(pkMatric As Integer, aplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Tuple(Of Integer, String)
        Dim encEdu = (New GLOBAL_.ComportamentoAlunoService).DaDadosEncarregadoEducacaoDaMatricula(aplicacaoOrigem, pkMatric)
        If encEdu Is Nothing Then Return Nothing
        Return New Tuple(Of Integer, String)(encEdu.PK_EncarregadoEducacao, encEdu.Email)
    End Function
    ''' <summary>
    ''' Returns the tuple (guardian primary key, email, institutional email), or Nothing when no
    ''' guardian data exists. Callers check for Nothing before reading Item1 to Item3.
    ''' </summary>
    Private Shared Function GetEncEdu_PkEE_Email_EmailInst(pkMatric As Integer, aplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Tuple(Of Integer, String, String)
        Dim encEdu = (New GLOBAL_.ComportamentoAlunoService).DaDadosEncarregadoEducacaoDaMatricula(aplicacaoOrigem, pkMatric)
        If encEdu Is Nothing Then Return Nothing
        Return New Tuple(Of Integer, String, String)(encEdu.PK_EncarregadoEducacao, encEdu.Email, encEdu.EmailInstitucional)
    End Function
    ''' <summary>
    ''' Returns String.Empty instead of Nothing when the enrolment has no guardian data.
    ''' </summary>
    Private Shared Function GetEmailEncEdu(pkMatric As Integer, aplicacaoOrigem As MilaLia.Core.Shared.AppItem) As String
        Dim encEdu = (New GLOBAL_.ComportamentoAlunoService).DaDadosEncarregadoEducacaoDaMatricula(aplicacaoOrigem, pkMatric)
        If encEdu Is Nothing Then Return String.Empty
        Return encEdu.Email
    End Function

    ''' <summary>
    ''' Da o ID de um utilizador pelo login
    ''' </summary>
    Public Shared Function IDUtilizadorLogin(login As String) As Integer
        ' Only active users (Ativo not 0) are matched, so an inactive login does not resolve to an
        ' id.
        Return DALIDENT.DB.Select(DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno).From(DALIDENT.UtilizadorExterno.Schema).Where(DALIDENT.UtilizadorExterno.Columns.Ativo).IsNotEqualTo(0).And(DALIDENT.UtilizadorExterno.Columns.Login).IsEqualTo(login).ExecuteScalar(Of Integer)
    End Function
    ''' <summary>
    ''' Da o login de um utilizador pelo ID
    ''' </summary>
    Public Shared Function LoginUtilizadorID(idUtilizador As Integer) As String
        ' There is no Ativo filter here, unlike IDUtilizadorLogin, so inactive users' logins still
        ' resolve. FirstCell returns "" when no row is found.
        Return MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of String)(DALIDENT.DB.Select(DALIDENT.UtilizadorExterno.Columns.Login).From(DALIDENT.UtilizadorExterno.Schema).Where(DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno).IsEqualTo(idUtilizador).ExecuteDataSet.Tables(0), "")
    End Function
    ''' <summary>
    ''' Da o utilizador Externo pelo login, para fazer a autenticação, só devolve se tiver pelo menos 1 ligação E ESTE LIGADO AO ALUNO COM DETERMINADO PROCESSO
    ''' </summary>
    Public Shared Function UtilizadorProcessoUtilizadorLogin(login As String, processo As Integer) As UtilizadorExterno
        ' The join and filters find the id only when the user is active, has this login and has a
        ' relation to this exact processo. Otherwise FirstCell falls back to 0.
        Dim idUtilizador As Integer = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(DALIDENT.DB.Select(DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno).From(DALIDENT.UtilizadorExterno.Schema).InnerJoin(DALIDENT.RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn, DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn).Where(DALIDENT.UtilizadorExterno.Columns.Ativo).IsNotEqualTo(0).And(DALIDENT.UtilizadorExterno.Columns.Login).IsEqualTo(login).And(DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Processo).IsEqualTo(processo).ExecuteDataSet.Tables(0), 0)
        ' Loads all of the user's linked students and keeps the one with the requested processo.
        ' FirstOrDefault gives Nothing when none matches.
        Return DaAlunosUtilizadorCompleto(idUtilizador).FirstOrDefault(Function(u) u.Processo = processo)
    End Function

    ''' <summary>
    ''' Returns the login and parentesco description of each linked user who receives guardian
    ''' information for the processo.
    ''' </summary>
    Public Shared Function EmailsEncarregadoEducacao(processo As Integer) As IEnumerable(Of EmailsEE)

        ' The filters keep links with RecebeInfoEE set and with a non-null login and parentesco
        ' description.
        Dim dt = DALIDENT.DB.Select(DALIDENT.UtilizadorExterno.Columns.Login, DALIDENT.Parentesco.Columns.Descricao).From(DALIDENT.RelacaoUtilizadorExternoAluno.Schema).InnerJoin(DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, DALIDENT.RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).InnerJoin(DALIDENT.Parentesco.Pk_ParentescoColumn, DALIDENT.RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).Where(DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Processo).IsEqualTo(processo).And(DALIDENT.RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE).IsNotEqualTo(0).And(DALIDENT.UtilizadorExterno.Columns.Login).IsNotNull.And(DALIDENT.Parentesco.Columns.Descricao).IsNotNull.ExecuteDataSet.Tables(0)
        Dim l As New List(Of EmailsEE)
        For Each dr As DataRow In dt.Rows
            Dim email = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.UtilizadorExterno.Columns.Login, "")
            Dim parentesco = MilaLia.Core.Extensions.Data.DataRows.Try(dr, DALIDENT.Parentesco.Columns.Descricao, "")
            l.Add(New EmailsEE With {.Email = email, .Parentesco = parentesco})
        Next
        Return l
    End Function

    Public Shared Sub DeleteRelacao(idRelacao As Integer, operador As String, ip As String)
        ' Loads the relation row by its primary key.
        Dim rel As New DALIDENT.RelacaoUtilizadorExternoAluno(idRelacao)
        If rel Is Nothing Then Return

        ' Login, parentesco and processo are read before the delete, so the log message can
        ' describe the link that is being removed.
        Dim login = LoginUtilizadorID(rel.Fk_UtilizadorExterno)
        ' A parentesco id missing from the lookup gives Nothing, which String.Format renders as
        ' empty text.
        Dim parentesco = DaParentescos().Try(rel.Fk_Parentesco, Nothing)
        Dim processo = rel.Processo

        Dim data = Now.Date.ToLongStringWithWeekDayPortuguese
        Dim user = operador
        Dim assunto As String = "RELACAO_ACESSO_REMOVIDA"
        Dim log = "A ligação entre o utilizador com correio electrónico {0} e o aluno com processo {1} com tipo de parentesco {2} foi removida pelo utilizador {3} em {4}"
        ' Placeholders {0} to {4} are filled with login, processo, parentesco, operator and the
        ' long Portuguese date with weekday.
        log = String.Format(log, login, processo, parentesco, operador, data)

        Dim logSvc As New TalroZo.EnsinoBasico.LogService(operador, ip)
        ' The log is written before the delete, so if SetLog throws, the relation stays in place.
        logSvc.SetLog(assunto, log, Nothing, "")
        DALIDENT.RelacaoUtilizadorExternoAluno.Delete(idRelacao)
    End Sub
    ''' <summary>
    ''' Verifica se o nif da escola ta dispnivel para fazer o login nas apps
    ''' </summary>
    Public Shared Function VerificaEscolaTemApp(nif As String) As Boolean
        Dim client As RestClient = New RestClient("https://demo.schoolapps.example/appmagic/")
        ' The nif is appended to the request path, and the API key goes in an apikey header.
        Dim request As RestRequest = New RestRequest("api/galmelio/" & nif, RestSharp.Method.GET)
        request.AddHeader("apikey", "YOUR_API_KEY")
        Dim response As IRestResponse(Of Boolean) = client.Execute(Of Boolean)(request)

        Try
            ' CBool converts the raw response text, such as "True", "False" or a number. Empty
            ' content from a failed request, or any text that cannot be converted, throws and ends
            ' in False.
            Return CBool(response.Content)
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Da pedido de recuperação de palavra passe
    ''' </summary>
    Public Shared Function GetToken(token As String) As DALIDENT.U_ChangePasswordToken
        ' Loads the token row whose Token column equals the given value.
        Return New DALIDENT.U_ChangePasswordToken(DALIDENT.U_ChangePasswordToken.Columns.Token, token)
    End Function
    ''' <summary>
    ''' Cria um pedido de recuperação de palavra passe
    ''' </summary>
    Public Shared Sub CreateToken(email As String, token As String)
        ' Each new request row is created active. Save stores it.
        Dim dal As New DALIDENT.U_ChangePasswordToken() With {
            .Email = email,
            .Ativo = True,
            .Token = token
        }
        dal.Save()
    End Sub

    ''' <summary>
    ''' Da a informação da configuração da escola (Se possui Ensino Basico ou pré)
    ''' </summary>
    Public Shared Function GetSchoolConfig() As DALENSINOBASICO.Configuracao
        ' Always reads the configuration row whose Fk_Escola is 1.
        Return New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
    End Function


    ''' <summary>
    ''' Checks wether or not the given email belongs to the given processe's EE
    ''' </summary>
    ''' <param name="email">The EE's login used in the galmelioGO platform</param>
    ''' <param name="processo">The processo of a student linked to the EE directly</param>
    Public Shared Function IsEE_ByProcesso(email As String, processo As Integer, isPro As Boolean, idMatricula As Integer) As Boolean
        ' A blank email, a processo of 0 or less, or an idMatricula of 0 returns False (Nothing
        ' compared with an Integer means 0). Past this guard, processo is not used.
        If String.IsNullOrWhiteSpace(email) OrElse processo <= 0 OrElse idMatricula = Nothing Then Return False
        ' isPro decides whether the guardian is looked up in the Profissional or the EnsinoBasico
        ' application.
        Dim emailEE = GetEncEdu_PkEE_Email_EmailInst(idMatricula, If(isPro, MilaLia.Core.Shared.AppItem.Profissional, MilaLia.Core.Shared.AppItem.EnsinoBasico))
        If emailEE Is Nothing Then Return False

        ' Both sides are trimmed and upper-cased, and missing guardian emails become "". Because a
        ' blank email was already rejected, "" never matches.
        Return email.Trim.ToUpper = If(emailEE.Item2, "").Trim.ToUpper OrElse
            email.Trim.ToUpper = If(emailEE.Item3, "").Trim.ToUpper
    End Function
    ''' <summary>
    ''' Resolves the enrolment from the student and school year, then hands off to the overload that
    ''' takes a matrícula.
    ''' </summary>
    Public Shared Function IsEE(email As String, idAluno As Integer, anoLetivo As Integer) As Boolean
        If String.IsNullOrWhiteSpace(email) Then Return False
        Dim app As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.EnsinoBasico
        Dim idMatricula As Integer = 0
        Dim sMatricula As New TalroZo.EnsinoBasico.MatriculaService
        idMatricula = sMatricula.GetPKMatricula(idAluno, anoLetivo)
        ' The professional enrolment is only tried when no basic-school enrolment exists and
        ' SubSistema.TemProfissional(False) is true. In that case app switches to Profissional, so
        ' the guardian is looked up there.
        If (idMatricula = 0 And SubSistema.TemProfissional(False)) Then
            Dim mpro As New BriteRix.DAL.MatriculaService
            idMatricula = mpro.DaIDMatriculaAlunoAnoLectivo(idAluno, anoLetivo, True)
            app = MilaLia.Core.Shared.AppItem.Profissional
        End If

        ' With no enrolment in either subsystem, the email cannot be a guardian's.
        If idMatricula = 0 Then Return False
        Return UtilzadoresService.IsEE(email, idMatricula, app)
    End Function

    ''' <summary>
    ''' Compares the trimmed, lower-cased email with the guardian's email and institutional email,
    ''' read through the service that matches app.
    ''' </summary>
    Public Shared Function IsEE(email As String, idMatricula As Integer, app As MilaLia.Core.Shared.AppItem) As Boolean
        If String.IsNullOrWhiteSpace(email) Then Return False
        Dim mail = email.Trim.ToLower
        Dim eeEmail As String = ""
        Dim eeEmailInst As String = ""

        ' Any other app value leaves both guardian emails empty, so the result is False.
        Select Case app
            Case MilaLia.Core.Shared.AppItem.EnsinoBasico
                Dim encEdu = (New TalroZo.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(idMatricula)
                eeEmail = If(encEdu.Email, "").Trim.ToLower
                eeEmailInst = If(encEdu.EmailInstitucional, "").Trim.ToLower
            Case MilaLia.Core.Shared.AppItem.Profissional
                Dim encEdu = (New TalroZo.GLOBAL_.Profissional.ProfissionalMatriculaService).DaDadosEncarregadoEducacaoPelaMatriculaSemCP(idMatricula)
                eeEmail = If(encEdu.Email, "").Trim.ToLower
                eeEmailInst = If(encEdu.EmailInstitucional, "").Trim.ToLower
        End Select

        ' Empty guardian emails are skipped, so only a real address can match. For example, an
        ' email padded with spaces and written in capitals still matches the same address in lower
        ' case.
        If Not String.IsNullOrEmpty(eeEmail) AndAlso mail = eeEmail Then Return True
        If Not String.IsNullOrEmpty(eeEmailInst) AndAlso mail = eeEmailInst Then Return True

        Return False
    End Function

    ' Dada a lista de utilizadores que deram login a plataforma
    ' Os utilizadores que estao como encarregados de educacao sao "linkados" aos alunos que acompanham, com o processo e tipo de relacao
    Public Shared Function GetListaUtilizadorComLigacaoAluno(lUtilizador As List(Of Integer)) As Dictionary(Of Integer, List(Of Tuple(Of Integer, String, String)))
        ' The result is keyed by user id. Each value lists one (processo, parentesco description,
        ' login) tuple per relation.
        Dim dicUtComLigacao As New Dictionary(Of Integer, List(Of Tuple(Of Integer, String, String)))
        Dim lUtil As New List(Of DALIDENT.UtilizadorExterno)
        Dim lRelacao As New List(Of DALIDENT.RelacaoUtilizadorExternoAluno)

        ' The ids are queried in chunks of up to 2000, each one through an IN comparison for users
        ' and for their relations.
        For Each lsIds In (New GLOBAL_.UtilService).GetSplittedList(lUtilizador, 2000)
            lUtil.AddRange(New DALIDENT.UtilizadorExternoCollection().Where(DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno, SubSonic.Comparison.In, lsIds).Load.GetList)
            lRelacao.AddRange(New DALIDENT.RelacaoUtilizadorExternoAlunoCollection().Where(DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno, SubSonic.Comparison.In, lsIds).Load.GetList)
        Next

        ' The parentesco lookup is loaded once and reused for every relation.
        Dim dicParentesco = DaParentescos()

        ' Users with no relations still get an entry with an empty list. Ids with no user row get
        ' no entry.
        For Each ue In lUtil
            Dim lRel = lRelacao.FindAll(Function(r) r.Fk_UtilizadorExterno = ue.Pk_UtilizadorExterno)
            Dim lDadosRel As New List(Of Tuple(Of Integer, String, String))
            For Each rel In lRel
                lDadosRel.Add(New Tuple(Of Integer, String, String)(rel.Processo, dicParentesco(rel.Fk_Parentesco), ue.Login))
            Next
            ' Assigning through the indexer overwrites instead of throwing, so a user loaded twice
            ' does not cause an error.
            dicUtComLigacao(ue.Pk_UtilizadorExterno) = lDadosRel
        Next

        Return dicUtComLigacao
    End Function


End Class
