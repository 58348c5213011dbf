Imports InovarDal
Imports InovarDal.DALIDENT

Imports System.Web.Security
Imports TalroZo.GLOBAL_.Mensagens
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores

Imports InovarDal.Utils

Namespace GLOBAL_

    ''' <summary>
    ''' Keeps teacher records (Professor), membership users and the LigacaoUtilizadorProfessor links
    ''' between them in step. It imports staff rows, creates logins and role memberships, and
    ''' maintains display names in NomesUtilizadores. It also offers lookups between user ids,
    ''' logins, e-mails and teacher ids, and removes the Supervisor role from users who have not
    ''' accessed the system recently.
    ''' </summary>
    Public Class UtilizadorService
        ''' <summary>
        ''' Caracteres que são interditos para Login do utilizador
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly FORBIDDEN_CHARS_TO_LOGIN() As Char = {","}
        ''' <summary>
        ''' Role name used both in Roles calls and as a literal inside the SQL of
        ''' getListaLoginsDocentes, so it must equal the PerfilDaAplicacao.Nome stored in the
        ''' database.
        ''' </summary>
        Private Const PERFIL_DOCENTE As String = "Pessoal Docente"

        ''' <summary>
        ''' Placeholder e-mail given to accounts created without an address.
        ''' SincronizaProfessoresUtilizadores treats a membership e-mail equal to it as replaceable.
        ''' GetRealUserNamesByEMail repeats the same literal inside its SQL, so the two must change
        ''' together.
        ''' </summary>
        Private Const NO_EMAIL As String = "no.email@nowhere.com"


        ''' <summary>
        ''' One pair per teacher whose candidate login was rejected by IsInvalidLogin: the teacher's
        ''' name and the rejected login text.
        ''' </summary>
        Public Class DocenteUtilizador
            Public Property Docente As String
            Public Property Utilizador As String
        End Class

        ''' <summary>
        ''' Rebuilt at the start of every SincronizaProfessoresUtilizadores call, so it only
        ''' describes the last run made by this instance.
        ''' </summary>
        Dim _UtilizadoresNaoSincronizados As List(Of DocenteUtilizador)
        ''' <summary>
        ''' Returns Nothing until SincronizaProfessoresUtilizadores has run once on this instance.
        ''' </summary>
        ReadOnly Property UtilizadoresNaoSincronizados() As List(Of DocenteUtilizador)
            Get
                Return _UtilizadoresNaoSincronizados
            End Get
        End Property
        ''' <summary>
        ''' Liga os Docentes a Utilizadores do Galmelio, Cria Utilizadores para Docentes que não os tenham
        ''' </summary>
        ''' <param name="pkEscola"></param>
        ''' <returns>Numero de Ligações Criadas</returns>
        ''' <remarks></remarks>
        Function SincronizaProfessoresUtilizadores(ByVal pkEscola As Integer, ByVal user As String, ByVal ip As String, loginNIF As Boolean) As Integer
            ' Works in three passes. The loop classifies each non-deleted teacher. A teacher
            ' without a matching membership user goes into profs. A teacher with such a user but
            ' without a link gets a new link row in ligacoesUsers. After the loop the links are
            ' batch-saved, CriaUsers creates accounts for profs, and surplus links are purged last
            ' so that the purge sees every new row. The return value is profs.Count plus the new
            ' links, counted before CriaUsers skips any teacher.
            Dim logService As New EnsinoBasico.LogService(user, ip)
            _UtilizadoresNaoSincronizados = New List(Of DocenteUtilizador)

            ' Both collections are loaded once. The LINQ queries below run in memory against this
            ' snapshot, so links queued or deleted during the loop are not reflected in it.
            Dim professores = New ProfessorCollection().Where(Professor.Columns.Apagado, 0).Load()
            Dim ligacoesProfessorUtilizador = New LigacaoUtilizadorProfessorCollection().Load()

            ' Accumulators filled by the loop and written only after it ends: teachers needing a
            ' new account, and link rows to insert.
            Dim profs As New ProfessorCollection
            Dim ligacoesUsers As New LigacaoUtilizadorProfessorCollection

            Dim docenteService As New EnsinoBasico.DocenteService
            Dim NumeroLigacoes As Integer

            For Each prof In professores
                Dim fkProfessor = prof.Pk_Professor
                Dim nID As String = ""
                ' loginNIF picks the login source: NumeroContribuinte when True, NumID otherwise.
                ' A teacher whose chosen field is Nothing is skipped silently and is not reported
                ' in UtilizadoresNaoSincronizados.
                If loginNIF Then
                    If prof.NumeroContribuinte Is Nothing Then
                        Continue For
                    Else
                        nID = prof.NumeroContribuinte.Trim
                    End If
                Else
                    If prof.NumID Is Nothing Then
                        Continue For
                    Else
                        nID = prof.NumID.Trim
                    End If
                End If

                ' After trimming, "0" and the empty string both mean no identifier. For example, a
                ' NumID of " 0 " becomes "0" and the teacher is skipped.
                If nID.IsIn({"0", ""}) Then Continue For

                ' A login containing a forbidden character, such as "123,45", is never created or
                ' linked. It is only reported through UtilizadoresNaoSincronizados.
                If IsInvalidLogin(nID) Then
                    _UtilizadoresNaoSincronizados.Add(New DocenteUtilizador With {
                      .Docente = prof.Nome,
                      .Utilizador = nID
                    })

                    Continue For
                End If

                ' The returned collection can hold users whose names differ from nID. The check
                ' below therefore indexes it by the exact name, and the later loop compares
                ' UserName again.
                Dim users As MembershipUserCollection = Membership.FindUsersByName(nID)

                ' No exact membership user exists for this login.
                If users.Count = 0 OrElse users(nID) Is Nothing Then
                    ' A teacher without links is queued for account creation. If a link exists,
                    ' only its first row's user is checked. When that user no longer exists, the
                    ' teacher's links are deleted (0 as user) and the teacher is queued. A link to
                    ' a user that still exists keeps the teacher out of CriaUsers.
                    Dim lp = (From l In ligacoesProfessorUtilizador Where l.Fk_Professor = fkProfessor)
                    If lp.Count = 0 Then
                        profs.Add(prof)
                    Else
                        Dim docenteUtilizadorNaoExist As Boolean = Not docenteService.VerificaSePkUtilizadorExiste(lp.ElementAtOrDefault(0).Fk_Utilizador)

                        If docenteUtilizadorNaoExist Then
                            docenteService.ApagaLigacaoPeloUtilizadorOuProfessor(fkProfessor, 0)
                            profs.Add(prof)
                        End If
                    End If

                    Continue For
                End If
                ' Stays 0 when no user in the collection has exactly this name; the teacher is
                ' then skipped after the loop.
                Dim fkUtilizador As Integer = 0

                For Each memUser As MembershipUser In users
                    If memUser.UserName <> nID Then Continue For
                    fkUtilizador = CInt(memUser.ProviderUserKey)
                    If fkUtilizador <> 0 AndAlso Not Lists.IsIn(prof.Email, {"", NO_EMAIL}) AndAlso memUser.Email = NO_EMAIL Then
                        memUser.Email = prof.Email
                        GalmelioMembership.UpdateUser(memUser)
                    End If
                    ' Only the first exact match is used.
                    Exit For
                Next

                If fkUtilizador = 0 Then
                    Continue For
                End If

                ' Any link with a positive user for this teacher ends processing, even if it
                ' points to a different user than the one found by login.
                Dim lup = (From l In ligacoesProfessorUtilizador Where l.Fk_Professor = fkProfessor AndAlso l.Fk_Utilizador > 0).Count

                If lup > 0 Then
                    Continue For
                End If

                Dim lpu = (From l In ligacoesProfessorUtilizador Where l.Fk_Professor = fkProfessor AndAlso l.Fk_Utilizador = fkUtilizador).Count

                If lpu = 1 Then
                    Continue For
                End If

                'qq anda feito está mal - 
                'verificava se o utilizador se tinha associado a mais de um docente, sendo o primeiro válido, os seguintes deveriam ter o Fk_Utilizador a 0
                'desta forma não é possível associar primeiro docente como tendo outra ligação.


                docenteService.ApagaLigacaoPeloUtilizadorOuProfessor(fkProfessor, fkUtilizador)

                ' The row is only queued here. It is written by the BatchSave after the loop,
                ' after the deletion call above has already run against the database.
                Dim ligacao As New LigacaoUtilizadorProfessor
                ligacao.Fk_Utilizador = fkUtilizador
                ligacao.Fk_Professor = fkProfessor
                ligacoesUsers.Add(ligacao)
            Next

            ' Saves all new links in one batch. The audit text is built from user and ip, with 50
            ' passed as its length argument.
            ligacoesUsers.BatchSave(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            ' The log entry records how many links were created and whether NIF was used as the
            ' login.
            logService.SetLog("833AB496-4A65-42C8-A29E-905E435884DF", "NovasLigacoes: {0}, NIFComoLogin: {1}".FormatWith(ligacoesUsers.Count, loginNIF), Nothing, "")

            ' Runs after the link BatchSave. CriaUsers saves its own links for the accounts it
            ' creates.
            CriaUsers(profs, user, ip, loginNIF)

            ' profs.Count includes teachers that CriaUsers may still skip, for example because the
            ' login already exists, so this can exceed the number of accounts created.
            NumeroLigacoes = profs.Count + ligacoesUsers.Count

            ' If the first purge method throws, the same cleanup is attempted through its SubSonic
            ' variant, and any exception from the fallback propagates.
            Try
                docenteService.ApagaLigacaoUtilizadorProfessorAMais()
            Catch ex As Exception
                docenteService.ApagaLigacaoUtilizadorProfessorAMais_BySubsonic()
            End Try

            Return NumeroLigacoes
        End Function
        ''' <summary>
        ''' True as soon as any character of login is in FORBIDDEN_CHARS_TO_LOGIN. An empty string
        ''' returns False. With the current array only a comma matters: "12,3" gives True and "123"
        ''' gives False.
        ''' </summary>
        Private Function IsInvalidLogin(login As String) As Boolean
            For Each c As Char In login
                If FORBIDDEN_CHARS_TO_LOGIN.Contains(c) Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Despite its name, this only ensures that the user with this key has the teacher role. It
        ''' does nothing when the user is missing or already holds the role.
        ''' </summary>
        Private Sub CheckUnificacaoPerfilGalmelioPessoalGalmelioAlunos(pkUtilizador As Integer)
            Dim utilizador = Membership.GetUser(pkUtilizador)
            If utilizador Is Nothing Then Exit Sub

            Dim perfis = Roles.GetRolesForUser(utilizador.UserName)

            If Not perfis.Contains(PERFIL_DOCENTE) Then
                Roles.AddUserToRole(utilizador.UserName, PERFIL_DOCENTE)
            End If
        End Sub

        ''' <summary>
        ''' Loads the teacher's link by Fk_Professor and checks that the linked membership user
        ''' holds the teacher role. It returns False when no user is found for the link's key.
        ''' </summary>
        Private Function CheckProfessorJaTemPerfilDocente(pkProfessor As Integer) As Boolean
            Dim ligacao As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Professor, pkProfessor)
            Dim user As MembershipUser = Membership.GetUser(ligacao.Fk_Utilizador)

            If user Is Nothing Then Return False

            Dim perfis = Roles.GetRolesForUser(user.UserName)

            Return perfis.Contains(PERFIL_DOCENTE)
        End Function

        ''' <summary>
        ''' Imports staff rows flagged Deleted = 0 from the DALGESTREC source. Rows not marked as
        ''' teachers only get a membership user and a display name. Teacher rows are matched to
        ''' Professor by NIF (Cf), created or updated, and batch-saved together. The method then
        ''' runs SincronizaProfessoresUtilizadores and returns its count, not the number of teachers
        ''' saved.
        ''' </summary>
        Public Function RecuperaActualizaDadosGestRecP(ByVal pkEscola As Integer, usaGestRecP As Boolean, ByVal user As String, ByVal ip As String, loginNIF As Boolean, ActualizaEMail As Boolean) As Integer
            Dim docService As New EnsinoBasico.DocenteService
            Dim escService As New EnsinoBasico.ConfiguracaoEscola.Escola
            Dim servicoUtil As New UtilService
            Dim logservice As New EnsinoBasico.LogService(user, ip)

            ' A single string holding two column names that is passed as one select item. GestRecP
            ' mode reads DescrIdentificacao and NUMERO_BI; the other mode reads
            ' NumeroIdentificacao_Me and SegundoVinculo.
            Dim DescrIdentificacao As String = If(usaGestRecP, "DescrIdentificacao, NUMERO_BI", "NumeroIdentificacao_Me, SegundoVinculo")

            Dim docentesAAtualizar As New ProfessorCollection

            Dim listDto As EnsinoBasico.ConfiguracaoEscola.Escola.DTOConfiguracao = escService.Listar(pkEscola)

            ' Maps each display name to the user ids carrying it. A name with exactly one id is
            ' treated as identifying that user.
            Dim indiceProfessores As Dictionary(Of String, List(Of Integer)) = GetUsersIDsByNames(False)
            ' Only non-deleted rows are read. Activo is evaluated later, per row.
            Dim tbPessoal = DALGESTREC.DB.Select(DALGESTREC.Pessoal.Columns.Nome,
                                                 DescrIdentificacao,
                                                 DALGESTREC.Pessoal.Columns.Cf,
                                                 DALGESTREC.Pessoal.Columns.Email,
                                                 DALGESTREC.Pessoal.Columns.Numproc,
                                                 DALGESTREC.Pessoal.Columns.Telef,
                                                 DALGESTREC.Pessoal.Columns.Docente,
                                                 DALGESTREC.Pessoal.Columns.Activo,
                                                 DALGESTREC.Pessoal.Columns.Deleted) _
                                         .From(DALGESTREC.Pessoal.Schema) _
                                         .Where(DALGESTREC.Pessoal.Columns.Deleted).IsEqualTo(0) _
                                         .ExecuteDataSet().Tables(0)

            ' Audit text computed once for the final BatchSave.
            Dim userLogin As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
            For Each pessoalRow As DataRow In tbPessoal.Rows

                'qq terá DEPOIS SER ALTERADO PARA SEGUNDOVÍNCULO! - NÂO SE DEVE USAR O NÙMERO QUE ESTÀ NO PrimeiroVinculo


                Dim docenteCF As String = ""

                If (usaGestRecP) Then

                    docenteCF = DataRows.Try(pessoalRow, "DescrIdentificacao").Trim()
                Else
                    ' In non-GestRecP mode, a row with a nonzero SegundoVinculo is skipped. A
                    ' missing or unconvertible value counts as 0, so that row is kept.
                    If servicoUtil.TryGetValue(Of Integer)(pessoalRow("SegundoVinculo"), 0) <> 0 Then
                        Continue For
                    End If

                    docenteCF = DataRows.Try(pessoalRow, "NumeroIdentificacao_Me").Trim()
                End If

                ' A row without identification is skipped before the teacher check, so even
                ' non-teacher staff get no user from it.
                If (servicoUtil.Empty(docenteCF)) Then
                    Continue For
                End If

                ' Numproc, Nome and Cf are converted directly, unlike the columns read through
                ' DataRows.Try, so these three columns must be present and non-null.
                Dim pkDocente_GestRecP As Integer = pessoalRow("Numproc")

                Dim nomeDocente As String = CStr(pessoalRow("Nome")).Trim()
                Dim cf As String = CStr(pessoalRow("Cf")).Trim()
                Dim email As String = DataRows.Try(pessoalRow, "Email").Trim()
                Dim telef As String = DataRows.Try(pessoalRow, "Telef").Trim()

                ' Docente other than "S", with "N" as the default, marks non-teacher staff. If the
                ' name maps to exactly one user, only that user's display name is set. Otherwise
                ' SetNameUser finds or creates a user whose login is Cf. For example, "Ana Silva"
                ' mapped to [42] updates user 42, while a mapping to [42, 57] or no mapping goes
                ' by Cf.
                If DataRows.Try(Of String)(pessoalRow, DALGESTREC.Pessoal.Columns.Docente, "N") <> "S" Then

                    'sete o docente
                    'e cLT um utilizador com este nome e apenas 1, associe a esse utilizador (dava jeito poder associar a um utilizador fora do GalmelioId...)
                    'caso contrário crio directamente um utilizador para este docente, associando o email se disponível
                    If indiceProfessores.Keys.Contains(nomeDocente) AndAlso indiceProfessores(nomeDocente).Count = 1 Then
                        'utilizador existe e só tem um com o mesmo nome - associa
                        SetNameUser(indiceProfessores(nomeDocente).FirstOrDefault(), nomeDocente, user, ip)
                    Else
                        ' The generated password length is at least 16: with a provider minimum of
                        ' 7 the length is 16, and with a minimum of 20 it is 20.
                        SetNameUser(cf, Membership.GeneratePassword(Math.Max(Membership.MinRequiredPasswordLength, 16), Membership.MinRequiredNonAlphanumericCharacters), nomeDocente, email, user, ip)
                    End If
                    Continue For
                End If

                ' Loads the teacher whose NumeroContribuinte equals Cf. IsNew is True when none
                ' exists.
                Dim professorGalmelio As New Professor(Professor.Columns.NumeroContribuinte, cf)

                Dim usr_Activo As Boolean = DataRows.Try(Of Boolean)(pessoalRow, DALGESTREC.Pessoal.Columns.Activo, False)
                Dim usr_Deleted As Boolean = DataRows.Try(Of Boolean)(pessoalRow, DALGESTREC.Pessoal.Columns.Deleted, False)
                Dim isActive As Boolean = usr_Activo AndAlso Not usr_Deleted

                ' Inactive or deleted staff are never created as new teachers. Existing teachers
                ' are still updated and, below, marked Apagado = False.
                If professorGalmelio.IsNew AndAlso Not isActive Then
                    Continue For
                End If

                'só avança caso NumeroContribuinte (NIF) NÂO EXISTA em Professor
                'ou seja, caso exista o Professor, o prof novo não é criado
                'tirar condição caso possam NIF duplicados
                If docService.VerificaNumeroContribuinteDocente(cf, professorGalmelio.Pk_Professor) Then
                    Continue For
                End If


                ' Logged before any field is changed, so the entry reflects the record as loaded.
                logservice.SetLog("8E8135F4-2907-4609-9E57-4666962320E3", professorGalmelio)

                ' New teachers get name, short name, NumID, NIF and e-mail. Existing ones keep
                ' these fields, except that e-mail is replaced when ActualizaEMail is set and the
                ' new address is not blank.
                If professorGalmelio.IsNew Then
                    professorGalmelio.Nome = UtilService.ToProperCase(nomeDocente)
                    professorGalmelio.NomeReduzido = UtilService.ToProperCase(servicoUtil.DaPrimeiroUltimoNome(nomeDocente))
                    professorGalmelio.NumID = docenteCF
                    professorGalmelio.NumeroContribuinte = cf
                    professorGalmelio.Email = email
                ElseIf ActualizaEMail AndAlso Not String.IsNullOrWhiteSpace(email) Then
                    professorGalmelio.Email = email
                End If
                ' These fields are written for every teacher that reaches this point, so an empty
                ' Telef clears the stored phone.
                professorGalmelio.Telefone = telef
                professorGalmelio.Fk_Pessoal = pkDocente_GestRecP
                professorGalmelio.Apagado = False

                professorGalmelio.Fk_Escola = pkEscola
                docentesAAtualizar.Add(professorGalmelio)

            Next

            ' All teacher changes from the loop are persisted here in one batch. Nothing is saved
            ' for teacher rows before this call.
            docentesAAtualizar.BatchSave(userLogin)

            ' The user linking runs only after the teachers are saved, so new teachers are present
            ' when it loads the Professor table.
            Return SincronizaProfessoresUtilizadores(pkEscola, user, ip, loginNIF)


            'localizar quais os que já existem com base no NIF, para apagar da lista pessoalRow novo
            'obter lista de users do GalmelioId com o nome de docente dos que existem no Pessoal e têm menos de 8 dígitos
            'obter lista de utilizadores do a associar os utilizadores dos que existem no Pessoal e têm mais de 8 dígitos, com danos da Tabela Utilizadores
            'associar linhas a Utilizadores
            'BatchSave  no Docente
            'correr ligação automática a users
            'apagar todos os Users que não estão associados a qq perfil no GalmelioId


        End Function
        ''' <summary>
        ''' Imports active, non-deleted staff from the DALPESSOAL source. Unlike the GestRecP
        ''' import, each teacher is saved immediately, is given a teaching group, and is linked to
        ''' the user recorded in the staff row's FK_TabelaUtilizadores. The method ends by running
        ''' SincronizaProfessoresUtilizadores and returning its count.
        ''' </summary>
        Public Function RecuperaActualizaDadosGalmelioPessoal(ByVal pkEscola As Integer, ByVal user As String, ByVal ip As String, loginNIF As Boolean, ActualizaEMail As Boolean) As Integer
            ' Constructing a Pessoal record probes the source. If this throws, the method returns
            ' 0 without touching any data.
            Try
                Dim PessoalDB = New DALPESSOAL.Pessoal(0)
            Catch ex As Exception
                Return 0
            End Try
            Dim docService As New EnsinoBasico.DocenteService
            Dim servicoUtil As New UtilService
            Dim logservice As New EnsinoBasico.LogService(user, ip)
            Dim escService As New EnsinoBasico.ConfiguracaoEscola.Escola
            Dim msgService = New MensagensService


            Dim listDto As EnsinoBasico.ConfiguracaoEscola.Escola.DTOConfiguracao = escService.Listar(pkEscola)

            ' Built once before the loop, so users created during the loop are not in the index.
            Dim indiceProfessores As Dictionary(Of String, List(Of Integer)) = GetUsersIDsByNames(False)
            ' The aliases give the names read from the rows below. EmailInstitucional and
            ' TelemovelInstitucional are not aliased and are read through their column constants.
            Dim tbPessoal As DataTable = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " AS Pk_Pessoal",
                                                              DALPESSOAL.Pessoal.Columns.Nome & " AS Nome",
                                                              DALPESSOAL.Pessoal.Columns.Cf & " AS Cf",
                                                              DALPESSOAL.Pessoal.Columns.Email & " AS Email",
                                                              DALPESSOAL.Pessoal.Columns.EmailInstitucional,
                                                              DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc",
                                                              DALPESSOAL.Pessoal.Columns.Telef & " AS Telef",
                                                              DALPESSOAL.Pessoal.Columns.TelemovelInstitucional,
                                                              DALPESSOAL.Pessoal.Columns.NumeroIdentificacao & " AS NumeroIdentificacao",
                                                              DALPESSOAL.Pessoal.Columns.Docente & " Docente",
                                                              DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores & " FK_Utilizador",
                                                              DALPESSOAL.Pessoal.Columns.Activo & " Activo",
                                                              DALPESSOAL.Pessoal.Columns.Deleted & " Apagado") _
                                                      .From(DALPESSOAL.Pessoal.Schema) _
                                                      .Where(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                                                      .And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0) _
                                                      .ExecuteDataSet().Tables(0)

            For Each pessoalRow As DataRow In tbPessoal.Rows

                'qq terá DEPOIS SER ALTERADO PARA SEGUNDOVÍNCULO! - NÂO SE DEVE USAR O NÙMERO QUE ESTÀ NO PrimeiroVinculo

                Dim NumeroIdentificacao_Me As String = DataRows.Try(Of String)(pessoalRow, "NumeroIdentificacao", "0").Trim()

                If servicoUtil.Empty(NumeroIdentificacao_Me) Then
                    Continue For
                End If

                Dim pkDocente_Me As Integer = CType(pessoalRow("Pk_Pessoal"), Integer)
                Dim pkDocente_GestRecP As Integer = pessoalRow("Numproc")

                Dim nomeDocente As String = CStr(pessoalRow("Nome")).Trim()
                Dim cf As String = CStr(pessoalRow("Cf")).Trim()
                Dim email As String = DataRows.Try(pessoalRow, "Email").Trim()
                Dim emailInstitucional As String = DataRows.Try(Of String)(pessoalRow, DALPESSOAL.Pessoal.Columns.EmailInstitucional, "").Trim()
                Dim telef As String = DataRows.Try(pessoalRow, "Telef").Trim()
                Dim telemovelInstitucional As String = DataRows.Try(Of String)(pessoalRow, DALPESSOAL.Pessoal.Columns.TelemovelInstitucional, "").Trim()
                ' A nonzero FK_Utilizador means the staff row already points to a user id.
                Dim fkUtilizador As Integer = DataRows.Try(pessoalRow, "FK_Utilizador", 0)
                Dim userAssociado As Boolean = fkUtilizador <> 0

                ' For non-teacher staff, a linked user that no longer exists is dropped and then
                ' the name index is tried. For example, FK_Utilizador 15 with user 15 deleted, and
                ' the name mapped to [88], gives SetNameUser(88). If neither source yields an id,
                ' a user with login Cf is found or created.
                If DataRows.Try(Of String)(pessoalRow, "Docente", "N") <> "S" Then

                    'União com o GalmelioAlunos ou Gest. Recursos Púb. - Roles

                    'Caso o perfil "Pessoal Docente" não exista, então ver pela existência de uma pessoa com o mesmo nome:
                    '...em Gest Recursos? não. sem vínculo docente,...
                    '...será contra o nom de InovaMail? sim e único. Assume-se que é um utilizador que resulta da desunificação do ID20 com o Mail? sim

                    'Logo, chegamos ao ponto de associar este perfil ao utilizador já existente (o único deste nome existente no Inovamail)

                    'sete o docente
                    'e cLT um utilizador com este nome e apenas 1, associe a esse utilizador (dava jeito poder associar a um utilizador fora do GalmelioId...)
                    'caso contrário crio directamente um utilizador para este docente, associando o email se disponível
                    Dim userExistentePorAssociarNome As Boolean = indiceProfessores.Keys.Contains(nomeDocente) AndAlso indiceProfessores(nomeDocente).Count = 1
                    ' True when either the staff row or the name index offers a candidate user,
                    ' which still has to be checked below.
                    Dim associarAUtilizadorNaoVerificado As Boolean = userAssociado OrElse userExistentePorAssociarNome

                    If associarAUtilizadorNaoVerificado Then
                        If userAssociado Then
                            Dim objUser = GalmelioMembership.GetUser(fkUtilizador)
                            If IsNothing(objUser) Then
                                'perde associação a Utilizador por ter sido apagado
                                userAssociado = False
                                fkUtilizador = 0
                            End If
                        End If
                        If userExistentePorAssociarNome AndAlso Not userAssociado Then
                            fkUtilizador = indiceProfessores(nomeDocente).FirstOrDefault()
                        End If
                        If fkUtilizador <> 0 Then
                            'utilizador existe e só tem um com o mesmo nome - associa
                            SetNameUser(fkUtilizador, nomeDocente, user, ip)
                        Else
                            SetNameUser(cf, Membership.GeneratePassword(Math.Max(Membership.MinRequiredPasswordLength, 16), Membership.MinRequiredNonAlphanumericCharacters), nomeDocente, email, user, ip)
                        End If
                    Else
                        ' No candidate at all: a user is found or created by Cf, with a random
                        ' password.
                        SetNameUser(cf, Membership.GeneratePassword(Math.Max(Membership.MinRequiredPasswordLength, 16), Membership.MinRequiredNonAlphanumericCharacters), nomeDocente, email, user, ip)
                    End If

                    Continue For
                End If

                ' Matched by NIF. An existing teacher flagged Apagado is skipped below rather than
                ' revived, unlike the GestRecP import.
                Dim professorGalmelio As New Professor(Professor.Columns.NumeroContribuinte, cf)

                If Not professorGalmelio.IsNew AndAlso professorGalmelio.ApagadoHasValue AndAlso professorGalmelio.Apagado Then
                    Continue For
                End If

                Dim usr_Activo As Boolean = DataRows.Try(Of Boolean)(pessoalRow, "Activo", False)
                Dim usr_Deleted As Boolean = DataRows.Try(Of Boolean)(pessoalRow, "Apagado", False)
                Dim usr_isActive As Boolean = usr_Activo AndAlso Not usr_Deleted

                ' Always False in practice for new teachers, because the query already filters
                ' Deleted = 0 and Activo <> 0.
                If professorGalmelio.IsNew AndAlso Not usr_isActive Then
                    Continue For
                End If

                'só avança caso NumeroContribuinte (NIF) NÂO EXISTA em Professor
                'ou seja, caso exista o Professor, o prof novo não é criado
                'tirar condição caso possam NIF duplicados
                If docService.VerificaNumeroContribuinteDocente(cf, professorGalmelio.Pk_Professor) Then
                    Continue For
                End If


                ' Logged before any change to the loaded teacher.
                logservice.SetLog("E809DD71-87A3-4830-A5CB-C0A3DCEE56EA", professorGalmelio)

                ' New teachers take the institutional e-mail, not the personal one. For existing
                ' teachers with ActualizaEMail set and a non-blank institutional address, both the
                ' teacher and the membership account of FK_Utilizador are updated.
                If professorGalmelio.IsNew Then
                    professorGalmelio.Nome = UtilService.ToProperCase(nomeDocente)
                    professorGalmelio.NomeReduzido = UtilService.ToProperCase(servicoUtil.DaPrimeiroUltimoNome(nomeDocente))
                    professorGalmelio.NumID = NumeroIdentificacao_Me
                    professorGalmelio.NumeroContribuinte = cf
                    professorGalmelio.Email = emailInstitucional
                ElseIf ActualizaEMail AndAlso Not String.IsNullOrWhiteSpace(emailInstitucional) Then
                    professorGalmelio.Email = emailInstitucional
                    ' fkUtilizador here is still the value from the staff row, because only the
                    ' non-teacher branch changes it. When no user is found, only the teacher's
                    ' e-mail changes.
                    Dim memUserLogs = GalmelioMembership.GetUser(fkUtilizador)
                    If memUserLogs IsNot Nothing Then
                        Dim oldEmail = memUserLogs.Email
                        memUserLogs.Email = emailInstitucional
                        GalmelioMembership.UpdateUser(memUserLogs)
                        ' An ArgumentException from the mail-account change is ignored, so the
                        ' import continues after the membership e-mail has already been updated.
                        Try
                            msgService.AlterarContaEmail(oldEmail, emailInstitucional, user, ip, True)
                        Catch ex As ArgumentException

                        End Try
                    End If
                End If
                ' Numproc is stored as both Fk_Pessoal and NumeroDeProcesso.
                professorGalmelio.Fk_Pessoal = pkDocente_GestRecP
                professorGalmelio.NumeroDeProcesso = pkDocente_GestRecP
                professorGalmelio.Apagado = False

                professorGalmelio.Fk_Escola = pkEscola

                ' Phone priority: institutional mobile, then personal phone. If both are blank,
                ' the stored phone is kept.
                If Not String.IsNullOrWhiteSpace(telemovelInstitucional) Then
                    professorGalmelio.Telefone = telemovelInstitucional
                ElseIf Not String.IsNullOrWhiteSpace(telef) Then
                    professorGalmelio.Telefone = telef
                End If

                Dim userlogin As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
                ' Saved immediately so that Pk_Professor exists for the group and link rows
                ' written below.
                professorGalmelio.Save(userlogin)

                Dim profService = New TalroZo.Pessoal.PessoalService()
                ' The teaching group is looked up by NIF. An empty result means no group row is
                ' written.
                Dim idEnumGrupo = profService.GetGrupoDocenciaPessoal(professorGalmelio.NumeroContribuinte)

                If Not String.IsNullOrEmpty(idEnumGrupo) Then
                    ' Inserts the teacher/group pair only when it is absent, so repeated imports
                    ' do not duplicate it.
                    Dim profGrupos = DALIDENT.DB.Select() _
                                     .From(ProfessorGrupo.Schema) _
                                     .Where(ProfessorGrupo.Columns.Fk_Professor).IsEqualTo(professorGalmelio.Pk_Professor) _
                                     .And(ProfessorGrupo.Columns.IdEnumGrupo).IsEqualTo(idEnumGrupo) _
                                     .ExecuteAsCollection(Of ProfessorGrupoCollection)()
                    If profGrupos.Count = 0 Then
                        Dim profGrupo = New ProfessorGrupo()
                        profGrupo.Fk_Professor = professorGalmelio.Pk_Professor
                        profGrupo.IdEnumGrupo = idEnumGrupo
                        profGrupo.Save(userlogin)
                    End If
                End If

                ' A teacher already linked to a user that holds the teacher role is left as it is.
                If CheckProfessorJaTemPerfilDocente(professorGalmelio.Pk_Professor) Then
                    Continue For
                End If

                ' Read again from the row, not from the fkUtilizador variable.
                Dim FkUtilizadorPessoal As Integer = DataRows.Try(pessoalRow, "FK_Utilizador", 0)

                If FkUtilizadorPessoal = 0 Then
                    'Se não tiver associado, ignora

                    Continue For
                End If

                ' Deletes the teacher's existing links (0 as user) before inserting the one from
                ' the staff row, so this path leaves a single link for the teacher.
                docService.ApagaLigacaoPeloUtilizadorOuProfessor(professorGalmelio.Pk_Professor, 0)

                Dim ligacao As New LigacaoUtilizadorProfessor
                ligacao.Fk_Professor = professorGalmelio.Pk_Professor
                ligacao.Fk_Utilizador = FkUtilizadorPessoal
                ligacao.Save(userlogin)

                ' Gives the newly linked user the teacher role if it lacks it.
                CheckUnificacaoPerfilGalmelioPessoalGalmelioAlunos(ligacao.Fk_Utilizador)

            Next


            'localizar quais os que já existem com base no NIF, para apagar da lista pessoalRow novo
            'obter lista de users do GalmelioId com o nome de docente dos que existem no Pessoal e têm menos de 8 dígitos
            'obter lista de utilizadores do a associar os utilizadores dos que existem no Pessoal e têm mais de 8 dígitos, com danos da Tabela Utilizadores
            'associar linhas a Utilizadores
            'BatchSave  no Docente
            'correr ligação automática a users
            'apagar todos os Users que não estão associados a qq perfil no GalmelioId
            Return SincronizaProfessoresUtilizadores(pkEscola, user, ip, loginNIF)


        End Function
        ''' <summary>
        ''' Repeats the login checks of SincronizaProfessoresUtilizadores and skips logins that
        ''' already exist. Each account is created immediately with a random password, the teacher
        ''' role and a display name. The link rows are kept in memory and written together after the
        ''' loop.
        ''' </summary>
        Private Sub CriaUsers(profs As ProfessorCollection, userLog As String, ip As String, loginNIF As Boolean)

            Dim ligacoesusers As New LigacaoUtilizadorProfessorCollection
            Dim docenteService As New EnsinoBasico.DocenteService
            For Each prof In profs
                Dim login As String = ""
                If loginNIF Then
                    If prof.NumeroContribuinte Is Nothing Then Continue For
                    login = prof.NumeroContribuinte.Trim
                Else
                    If prof.NumID Is Nothing Then Continue For
                    login = prof.NumID.Trim
                End If
                ' Same rules as in SincronizaProfessoresUtilizadores: Nothing, "0", empty or
                ' forbidden-character logins create nothing.
                If login.IsIn({"0", ""}) Then Continue For
                If IsInvalidLogin(login) Then Continue For

                If docenteService.VerificaSeLoginExistente(login) = True Then
                    Continue For
                End If

                ' In VB, Nothing = "" is True, so a teacher whose e-mail is Nothing also receives
                ' the placeholder.
                Dim mail As String = If(prof.Email = "", NO_EMAIL, prof.Email)



                ' The new account's key becomes the link's Fk_Utilizador, and the name is written
                ' under that key.
                Dim user As MembershipUser = GalmelioMembership.CreateUser(login, Membership.GeneratePassword(Math.Max(Membership.MinRequiredPasswordLength, 16), Membership.MinRequiredNonAlphanumericCharacters), mail)

                Dim ligp As New LigacaoUtilizadorProfessor
                ' The role is granted by user name as soon as the account exists, before its link
                ' is saved.
                Roles.AddUserToRole(user.UserName, PERFIL_DOCENTE)

                ligp.Fk_Professor = prof.Pk_Professor
                ligp.Fk_Utilizador = CInt(user.ProviderUserKey)
                ligacoesusers.Add(ligp)

                SetNameUser(ligp.Fk_Utilizador, prof.Nome, userLog, ip)
            Next

            ' All links for the accounts created above are written in one batch.
            ligacoesusers.BatchSave(EnsinoBasico.UtilService.BuildBySubSonic(userLog, ip, 50))

        End Sub
        ''' <summary>
        ''' Adiciona os nomes do utilizador que estão em outras bases à tabela NomesUtilizador, numa da BD Utilizadores e Galmelio
        ''' </summary>
        ''' <param name="login">Login do utilizador(deve ser TryToInt ou é ignorado="</param>
        ''' <param name="name"></param>
        ''' <remarks></remarks>
        Private Sub SetNameUser(login As String, pass As String, name As String, email As String, user As String, ip As String)
            ' A login with a forbidden character does nothing. Unlike CriaUsers, "0" and empty
            ' logins are not filtered here.
            If IsInvalidLogin(login) Then
                Exit Sub
            End If


            ' A missing user, or one whose key converts to 0, is created with the given password.
            ' An empty e-mail, or Nothing, becomes the placeholder.
            Dim userMem As MembershipUser = GalmelioMembership.GetUser(login)

            'tente criar
            If userMem Is Nothing OrElse CInt(userMem.ProviderUserKey) = 0 Then
                userMem = GalmelioMembership.CreateUser(login, pass, If(email = "", NO_EMAIL, email))
            End If

            'se já existe ou não, corra
            SetNameUser(CInt(userMem.ProviderUserKey), name, user, ip)
        End Sub
        ''' <summary>
        ''' Adiciona os nomes do utilizador que estão em outras bases à tabela NomesUtilizador, numa da BD Utilizadores e Galmelio
        ''' </summary>
        ''' <param name="pkUser">Fk_Utilizador a associar o nome à Tabela NomesUtilizador</param>
        ''' <param name="name"></param>
        ''' <remarks></remarks>
        Public Sub SetNameUser(pkUser As Integer, name As String, user As String, ip As String)

            ' Upserts one NomesUtilizadores row per user. The SELECT decides between UPDATE and
            ' INSERT, and all three statements share the parameters @p1 (user key), @p2 (name) and
            ' @p3 (audit text).
            Dim selectSql As String = "SELECT FK_Utilizador FROM NomesUtilizadores WHERE FK_Utilizador = @p1"

            Dim insertSql As String = "INSERT INTO NomesUtilizadores (FK_Utilizador, Nome, CreatedOn, CreatedBy) VALUES (@p1, @p2, GETDATE(), @p3)"
            Dim updateSql As String = "UPDATE NomesUtilizadores SET Nome = @p2, ModifiedOn = GETDATE(), ModifiedBy = @p3 WHERE FK_Utilizador = @p1"
            ' Composed as IF EXISTS (select) UPDATE ELSE INSERT and sent as a single command. For
            ' example, user 42 with a row gets Nome and ModifiedOn updated; user 43 without one
            ' gets a new row.
            Dim sqlComando As String = "IF EXISTS (" & selectSql & ") " & updateSql & " ELSE " & insertSql

            SQL.X(BdItem.UTILIZADORES_GALMELIO, sqlComando, SQL.Parameter(Of Integer)("p1", pkUser), SQL.Parameter(Of String)("p2", name), SQL.Parameter(Of String)("p3", EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)))
        End Sub
        ''' <summary>
        ''' Candidate orphans are users with no role membership and no name row. Any candidate
        ''' linked to a teacher is spared. The remaining rows are logged in full and then deleted.
        ''' </summary>
        Public Sub DeleteOrphanUsers(user As String, ip As String)
            Dim logService As New EnsinoBasico.LogService(user, ip)

            Using users As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select Utilizador.* from Utilizador left join UtilizadorNoPerfil on PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador left join NomesUtilizadores on PK_Utilizador = NomesUtilizadores.FK_Utilizador where PK_NomeUtilizador is null and PK_UtilizadorNoPerfil is null", SQL.EmptyParam)
                Dim ids = DataTables.Distinct(users, "PK_Utilizador")
                ' Adds 0 when there are no candidates, so the IN list passed to the link query is
                ' not empty.
                If ids.Count = 0 Then ids.Add(0)
                Dim ligacoes = New LigacaoUtilizadorProfessorCollection().Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, SubSonic.Comparison.In, ids).Load

                For Each l In ligacoes
                    ' Each linked id's rows are removed from the DataTable, and AcceptChanges
                    ' drops them at once, so they are absent from both the log and the delete
                    ' list.
                    Dim userRows = users.Select("PK_Utilizador = " & l.Fk_Utilizador)
                    For Each row In userRows
                        users.Rows.Remove(row)
                    Next
                    users.AcceptChanges()
                Next
                ' The table name is set before the table is passed to the log.
                users.TableName = "Utilizador"
                logService.SetLog("80E1EF42-8FF2-4B92-9FCD-6F39B3FCE4CC", users)

                ' The ids still left in the table after the linked ones were removed are deleted
                ' from Utilizador.
                SQL.X(BdItem.UTILIZADORES_GALMELIO, "DELETE Utilizador WHERE PK_Utilizador IN " & UtilService.BuildIN(DataTables.Distinct(users, "PK_Utilizador"), ""), SQL.EmptyParam)
            End Using

        End Sub

        ''' <summary>
        ''' Grants the role named by the enum's description to the user linked to this teacher. It
        ''' does nothing when the teacher has no link or the linked user does not exist.
        ''' </summary>
        Public Sub AddProfToRole(pkProfessor As Integer, perfil As AcessoMenusAlunos.Perfis, user As String, ip As String)
            Dim ligacao As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Professor, pkProfessor)
            If ligacao.IsNew Then
                Exit Sub
            End If

            Dim userObj As MembershipUser = GalmelioMembership.GetUser(ligacao.Fk_Utilizador)
            If userObj Is Nothing Then Exit Sub


            Roles.AddUserToRole(userObj.UserName, perfil.GetDescription)
        End Sub
        ''' <summary>
        ''' Mirror of AddProfToRole: removes the described role from the teacher's linked user under
        ''' the same preconditions.
        ''' </summary>
        Public Sub RemoveProfFromRole(pkProfessor As Integer, perfil As AcessoMenusAlunos.Perfis, user As String, ip As String)
            Dim ligacao As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Professor, pkProfessor)
            If ligacao.IsNew Then
                Exit Sub
            End If

            Dim userObj As MembershipUser = GalmelioMembership.GetUser(ligacao.Fk_Utilizador)
            If userObj Is Nothing Then Exit Sub


            Roles.RemoveUserFromRole(userObj.UserName, perfil.GetDescription)
        End Sub

        ''' <summary>
        ''' True only when the Versao table holds this version row. Any error, such as a missing
        ''' table, gives False.
        ''' </summary>
        Public Function VerificaEncriptacao() As Boolean
            Try

                Dim dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "SELECT * FROM Versao WHERE Versao = '2014.001'", SQL.EmptyParam)

                Return dt.Rows.Count > 0
            Catch ex As Exception
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Returns the login for the user key, or "" when there is no row.
        ''' </summary>
        Public Function GetLogin(userID As Integer) As String
            Using dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select Login from Utilizador where PK_Utilizador = @p1", SQL.Parameter("p1", userID))
                Return dt.FirstCell("")
            End Using
        End Function

        'Obtem o nome do utilizador na ordem em que irá estar presente num ProfessorTurma. Pode ser na tabela de Ligações ou de Nomes com base na ordem da gravação dos dados (utilizados os NomesUtilizador apenas em situações excepcionais).
        Public Function GetRealUserName(userID As Integer) As String
            ' The teacher's name through the link takes precedence. ExecuteScalar yields Nothing
            ' when no link exists, and only then is NomesUtilizadores consulted, with "" returned
            ' if neither has a name.
            Dim name As String = DALIDENT.DB.Select(DALIDENT.Professor.Columns.Nome) _
                                 .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
                                 .InnerJoin(DALIDENT.Professor.Pk_ProfessorColumn, DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn) _
                                 .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(userID) _
                                 .ExecuteScalar(Of String)()

            If name IsNot Nothing Then

                Return name
            Else
                Using dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select Nome from NomesUtilizadores where FK_Utilizador = @p1", SQL.Parameter("p1", userID))

                    Return dt.FirstCell("")
                End Using
            End If
        End Function

        ''' <summary>
        ''' A login that is not found gives user id 0. The link is then loaded by that id, and its
        ''' Fk_Professor is returned.
        ''' </summary>
        Public Function GetProfId(login As String) As Integer
            Using dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select PK_Utilizador from Utilizador where Login = @p1", SQL.Parameter("p1", login))
                Dim userId = dt.FirstCell(0)

                Dim ligacao As New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, userId)
                Return ligacao.Fk_Professor
            End Using
        End Function
        ''' <summary>
        ''' Returns 0 when no user has this login.
        ''' </summary>
        Public Function GetUserID(login As String) As Integer
            Using dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select PK_Utilizador from Utilizador where Login = @p1", SQL.Parameter("p1", login))
                Return dt.FirstCell(0)
            End Using
        End Function
        ''' <summary>
        ''' Only users with at least one role membership are returned. DISTINCT removes the repeats
        ''' caused by users holding several roles.
        ''' </summary>
        Public Function GetLoginsUtilizadores() As Dictionary(Of Integer, String)
            'Usado no pedido à pessoa de apoio
            Dim utilizadoresCon = GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores()
            Dim servicoUtil = New UtilService()

            Dim strSQL As String = "SELECT DISTINCT Utilizador.PK_Utilizador, Utilizador.Login "
            strSQL += "FROM UtilizadorNoPerfil INNER JOIN  Utilizador ON UtilizadorNoPerfil.FK_Utilizador = Utilizador.PK_Utilizador "

            Dim logins As DataTable = SQL.Q(utilizadoresCon, strSQL, SQL.EmptyParam)
            Return DataTables.ToDictionary(logins, "PK_Utilizador", "Login")
        End Function
        ''' <summary>
        ''' Retorna dicionário com keys os PKs_Utilizadores e values as EMails
        ''' </summary>
        ''' <param name="UserIDs">Coleção de IDs de Utilizadores para obter as EMails</param>
        ''' <returns></returns>
        ''' <remarks>Caso UtilizadorID não tenha conta associada ou caso a email da conta seja inválida, irá fazer parte do dicionário "vazia"</remarks>
        Public Function GetEMailUtilizadores(UserIDs As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            ' Empty input gives an empty dictionary without querying.
            If Not UserIDs.HasItems Then
                Return (New Dictionary(Of Integer, String))
            End If

            ' All distinct ids go into a single IN list, without the 2000-id chunking used by the
            ' other batch lookups.
            Dim dt = SQL.Q(BdItem.UTILIZADORES_GALMELIO,
                           "SELECT DISTINCT Utilizador.PK_Utilizador, Utilizador.EMail FROM Utilizador " &
                           "WHERE PK_Utilizador IN " & UtilService.BuildIN(UserIDs.Distinct, ""),
                           SQL.EmptyParam)

            Dim dic = DataTables.ToDictionary(dt, "PK_Utilizador", "EMail")

            'adiciona as não existentes com valores vazios
            For Each id In UserIDs.Except(dic.Keys)
                ' Requested ids without a user row are added with "". For example, ids {3, 9} with
                ' only 3 in the table give {3: its e-mail, 9: ""}.
                dic(id) = ""
            Next

            Return dic
        End Function

        ''' <summary>
        ''' For each requested e-mail, the user with the highest PK_Utilizador is chosen. Its
        ''' display name is returned, or the e-mail itself when it has no name row. Blank and
        ''' placeholder addresses are excluded inside the SQL.
        ''' </summary>
        Public Function GetRealUserNamesByEMail(Emails As List(Of String)) As Dictionary(Of String, String)
            Dim logins As New Dictionary(Of String, String)

            Dim utilizadoresCon = GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores()
            Dim servicoUtil = New UtilService()

            Dim strSQL As String = "SELECT Email, ISNULL(Nome, Email) AS Nome " &
                                   "FROM  " &
                                   "(SELECT Email, MAX(PK_Utilizador) AS 'PK_Utilizador' " &
                                   "FROM Utilizador " &
                                   "WHERE Email NOT IN ('', 'no.email@nowhere.com') AND Email IN " & UtilService.BuildIN(Emails) &
                                   "GROUP BY Email) AS Mails " &
                                   "LEFT JOIN NomesUtilizadores ON Mails.PK_Utilizador = NomesUtilizadores.FK_Utilizador"


            Dim tbNomes As DataTable = SQL.Q(utilizadoresCon, strSQL, SQL.EmptyParam)

            For Each NomeRow As DataRow In tbNomes.Rows
                ' Keyed by the e-mail as stored in the table. A later row with the same key
                ' overwrites an earlier one.
                logins(DataRows.Try(NomeRow, "Email")) = DataRows.Try(NomeRow, "Nome")
            Next

            Return logins
        End Function
        ''' <summary>
        ''' Retorna dicionário com keys os PKs_Utilizadores e values as PKs_Professor
        ''' </summary>
        ''' <param name="UserIDs">Coleção de IDs de Utilizadores para obter os PKs_Professor</param>
        ''' <param name="SoActivos">Se a True apenas existiram Professores Activos</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetIDsProfessores(UserIDs As IEnumerable(Of Integer), Optional SoActivos As Boolean = False) As Dictionary(Of Integer, Integer)
            ' Maps user id to teacher id in chunks of 2000 ids, joined to Professor and optionally
            ' restricted to teachers with Apagado = 0.
            Dim resultado As New Dictionary(Of Integer, Integer)

            If Not UserIDs.HasItems Then
                Return resultado
            End If

            Dim servicoUtil = New UtilService()


            ' Each chunk is a separate query against the ALUNOS_ENS_BASICO database.
            For Each sublist In servicoUtil.GetSplittedList(UserIDs, 2000)
                Dim sqlStr As String
                sqlStr = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor) _
                         .From(DALIDENT.Tables.LigacaoUtilizadorProfessor) _
                         .InnerJoin(DALIDENT.Professor.Pk_ProfessorColumn, DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn) _
                         .BuildSqlStatement() _
                         & " WHERE " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador & " IN " & UtilService.BuildIN(sublist, "")

                If SoActivos Then
                    sqlStr &= " AND " & DALIDENT.Professor.Columns.Apagado & " = 0"
                End If

                ' Ordenação para que, para cada utilizador, o professor ou professores estejam num ficheiro sempre pela mesma ordem
                sqlStr &= " ORDER BY " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador & ", " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor


                Dim dt = SQL.Q(BdItem.ALUNOS_ENS_BASICO, sqlStr, SQL.EmptyParam)


                For Each r As DataRow In dt.Rows
                    ' Later rows overwrite earlier ones for the same user id.
                    resultado(DataRows.Try(r, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, 0)) = DataRows.Try(r, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, 0)
                Next
            Next

            Return resultado
        End Function

        ''' <summary>
        ''' Inverse of GetIDsProfessores, with teacher ids de-duplicated first. A teacher with
        ''' several links maps to the user of its highest link key.
        ''' </summary>
        Public Function GetUsersIDsOfProfessores(ProfessorIDs As IEnumerable(Of Integer), Optional SoActivos As Boolean = False) As Dictionary(Of Integer, Integer)
            Dim resultado As New Dictionary(Of Integer, Integer)

            If Not ProfessorIDs.HasItems Then
                Return resultado
            End If

            Dim servicoUtil = New UtilService()


            For Each sublist In servicoUtil.GetSplittedList(ProfessorIDs.Distinct.ToList, 2000)

                Dim sqlStr As String
                sqlStr = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor) _
                         .From(DALIDENT.Tables.LigacaoUtilizadorProfessor) _
                         .InnerJoin(DALIDENT.Professor.Pk_ProfessorColumn, DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn) _
                         .BuildSqlStatement() _
                         & " WHERE " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor & " IN " & UtilService.BuildIN(sublist, "")

                If SoActivos Then
                    sqlStr &= " AND " & DALIDENT.Professor.Columns.Apagado & " = 0"
                End If

                ' Ordenação para que, para cada utilizador, o professor ou professores estejam num ficheiro sempre pela mesma ordem
                sqlStr &= " ORDER BY " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor & ", " & DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor


                Dim dt = SQL.Q(BdItem.ALUNOS_ENS_BASICO, sqlStr, SQL.EmptyParam)


                For Each r As DataRow In dt.Rows
                    resultado(DataRows.Try(r, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, 0)) = DataRows.Try(r, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, 0)
                Next
            Next

            Return resultado
        End Function

        Public Function GetUsersWithDuplicatedEMails(Optional IncludeInvalidEMaisUsers As Boolean = False) As IEnumerable(Of MembershipUser)
            Dim users As IEnumerable(Of MembershipUser) = GalmelioMembership.GetAllUsers.Cast(Of MembershipUser)()


            If Not IncludeInvalidEMaisUsers Then users = users.Where(Function(u) EmailService.EEmailValido(u.Email, False))

            Return (From user As MembershipUser In users
                    Group user By user.Email Into g = Group
                    Where g.Count > 1
                    Select g.ToList) _
                  .SelectMany(Function(x) x)
        End Function

        ''' <summary>
        ''' Builds a map from display name to user ids. The inner join drops names of users that no
        ''' longer exist. OnlyDuplicated keeps only names that appear more than once, and a null
        ''' name becomes "".
        ''' </summary>
        Public Function GetUsersIDsByNames(Optional OnlyDuplicated As Boolean = False) As Dictionary(Of String, List(Of Integer))
            Dim r As New Dictionary(Of String, List(Of Integer))

            Dim strQ = "SELECT N.Nome, N.FK_Utilizador FROM NomesUtilizadores N INNER JOIN Utilizador U ON U.PK_Utilizador = N.FK_Utilizador "
            If OnlyDuplicated Then
                strQ &= "WHERE Nome IN(SELECT Ng.Nome FROM NomesUtilizadores Ng INNER JOIN Utilizador Ug ON Ug.PK_Utilizador = Ng.FK_Utilizador GROUP BY Nome HAVING(COUNT(PK_NomeUtilizador) > 1))"
            End If

            Dim dt = SQL.Q(BdItem.UTILIZADORES_GALMELIO, strQ, SQL.EmptyParam)

            For Each nu As DataRow In dt.Rows
                Dim nome = DataRows.Try(Of String)(nu, "Nome", "")
                Dim pkUtil = DataRows.Try(nu, "FK_Utilizador", 0)
                ' Creates the list on the first occurrence of a name, so every key holds at least
                ' one id.
                If Not r.Keys.Contains(nome) Then
                    r(nome) = New List(Of Integer)
                End If

                r(nome).Add(pkUtil)
            Next

            Return r
        End Function

        ''' <summary>
        ''' Reads all logins through the connection passed in. Rows with an empty login are skipped,
        ''' and for a repeated key the first row is kept.
        ''' </summary>
        Public Function getListaLoginsTodos(cnnU As String) As Dictionary(Of Integer, String)
            Dim sqlStr As String = ""
            Dim dicDados As New Dictionary(Of Integer, String)

            sqlStr = "SELECT Utilizador.PK_Utilizador, Utilizador.Login "
            sqlStr += "FROM Utilizador "
            sqlStr += "ORDER BY Utilizador.Login"

            Dim dt As DataTable = SQL.Q(cnnU, sqlStr, SQL.EmptyParam)

            For Each r As DataRow In dt.Rows
                If (DataRows.Try(Of String)(r, "Login", "")) = "" Then
                    Continue For
                End If

                Dim fkUtilizador As Integer = DataRows.Try(r, "PK_Utilizador", 0)

                If Not dicDados.ContainsKey(fkUtilizador) Then
                    dicDados.Add(fkUtilizador, DataRows.Try(Of String)(r, "Login", ""))
                End If
            Next

            Return dicDados
        End Function
        ''' <summary>
        ''' Retorna um dicionário construído por [Key = PK_Utilizador ; Value = Login] com os users que 
        ''' têm o perfil "docente"
        ''' </summary>
        ''' <param name="cnnU"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getListaLoginsDocentes(cnnU As String) As Dictionary(Of Integer, String)
            ' Same dictionary shape as getListaLoginsTodos, limited to users holding the teacher
            ' role in the GalmelioAlunos application.
            Dim sqlStr As String = ""
            Dim dicDados As New Dictionary(Of Integer, String)

            sqlStr = "SELECT Utilizador.PK_Utilizador, Utilizador.Login "
            sqlStr += "FROM UtilizadorNoPerfil INNER JOIN "
            sqlStr += "Utilizador ON UtilizadorNoPerfil.FK_Utilizador = Utilizador.PK_Utilizador INNER JOIN "
            sqlStr += "PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao INNER JOIN "
            sqlStr += "Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
            ' PERFIL_DOCENTE is inserted as a SQL literal, so a quote inside it would break the
            ' statement.
            sqlStr += "WHERE (Aplicacao.Nome = 'GalmelioAlunos') AND (PerfilDaAplicacao.Nome = '" & PERFIL_DOCENTE & "') "
            sqlStr += "ORDER BY Utilizador.Login"

            Dim dt As DataTable = SQL.Q(cnnU, sqlStr, SQL.EmptyParam)

            For Each r As DataRow In dt.Rows
                If (DataRows.Try(Of String)(r, "Login", "")) = "" Then
                    Continue For
                End If

                Dim fkUtilizador As Integer = DataRows.Try(r, "PK_Utilizador", 0)

                If Not dicDados.ContainsKey(fkUtilizador) Then
                    dicDados.Add(fkUtilizador, DataRows.Try(Of String)(r, "Login", ""))
                End If
            Next

            Return dicDados
        End Function

        ''' <summary>
        ''' Links a teacher to a user in three steps. It first repoints the teacher's first existing
        ''' link to the user, or else repoints the user's first existing link to the teacher, or
        ''' else inserts a new link. Each path then grants the teacher role and writes the same log
        ''' message.
        ''' </summary>
        Public Sub SetDocenteToLogin(PKDocente As Integer, PKUtilizador As Integer, NomeDocente As String, Login As String, EnderecoIP As String, LogUtilizadorIP As String)
            Dim uID As Integer
            Dim Mensagem As String = ""
            Dim logService As New EnsinoBasico.LogService(Login, EnderecoIP)

            Dim PkLigacao As New DataSet

            'Se já existir grava a atualização da ligacao  entre o profesor e o utilizador.
            Mensagem = "Atualizou Docente:" & NomeDocente & " PK:" & PKDocente & " Para o Login:" & Login & " PK:" & PKUtilizador & ""

            ' Only the first row is used. Other links of the same teacher are left unchanged.
            PkLigacao = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor).From(DALIDENT.LigacaoUtilizadorProfessor.Schema).Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(PKDocente).ExecuteDataSet()

            If (PkLigacao.Tables(0).Rows.Count <> 0) Then
                uID = DataRows.Try(PkLigacao.Tables(0).Rows(0), "Pk_LigacaoUtilizadorProfessor", 0)

                If (uID <> 0) Then
                    Dim ligacao As New DALIDENT.LigacaoUtilizadorProfessor(uID)
                    ligacao.Fk_Utilizador = PKUtilizador
                    ligacao.Save()

                    AddPerfilDocenteIfNotExists(PKUtilizador)

                    logService.SetLog("ASSOCIOU DOCENTE AO UTILIZADOR", Mensagem, Nothing, "")

                    Exit Sub
                End If
            End If

            ' Reached when the teacher has no link, or its first link key read as 0.
            PkLigacao = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor).From(DALIDENT.LigacaoUtilizadorProfessor.Schema).Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(PKUtilizador).ExecuteDataSet()

            If (PkLigacao.Tables(0).Rows.Count <> 0) Then
                uID = DataRows.Try(PkLigacao.Tables(0).Rows(0), "Pk_LigacaoUtilizadorProfessor", 0)

                If (uID <> 0) Then
                    Dim ligacao As New DALIDENT.LigacaoUtilizadorProfessor(uID)
                    ligacao.Fk_Professor = PKDocente
                    ligacao.Save()

                    AddPerfilDocenteIfNotExists(PKUtilizador)

                    logService.SetLog("ASSOCIOU DOCENTE AO UTILIZADOR", Mensagem, Nothing, "")

                    Exit Sub
                End If
            End If

            ' Key 0 creates a new record, which is inserted on Save.
            Dim ligacao2 As New DALIDENT.LigacaoUtilizadorProfessor(0)
            ligacao2.Fk_Utilizador = PKUtilizador
            ligacao2.Fk_Professor = PKDocente
            ligacao2.Save()

            AddPerfilDocenteIfNotExists(PKUtilizador)

            logService.SetLog("ASSOCIOU DOCENTE AO UTILIZADOR", Mensagem, Nothing, "")
        End Sub

        ''' <summary>
        ''' Grants the teacher role when the user exists and lacks it. A missing user is ignored.
        ''' </summary>
        Public Sub AddPerfilDocenteIfNotExists(pkUtilizador As Integer)
            Dim perfil = PERFIL_DOCENTE
            Dim objUser As MembershipUser = Membership.GetUser(pkUtilizador)
            If objUser Is Nothing Then Exit Sub

            If Not Roles.IsUserInRole(objUser.UserName, perfil) Then
                Roles.AddUserToRole(objUser.UserName, perfil)
            End If
        End Sub

        ''' <summary>
        ''' Dado um e-mail, obtém uma lista com os IDs dos utilizadores lá associados
        ''' </summary>
        ''' <param name="emails">o e-mail a pesquisar</param>
        ''' <returns>um dicionário com cada e-mail associado a uma lista de IDs de utilizadores</returns>
        ''' <remarks></remarks>
        Public Shared Function GetListIdUtilizadoresPeloEMail(emails As List(Of String)) As Dictionary(Of String, List(Of Integer))
            ' A null list, or one holding only blank entries, gives an empty dictionary without
            ' querying.
            Dim Result As New Dictionary(Of String, List(Of Integer))

            If emails Is Nothing OrElse Not emails.Any(Function(x) Not String.IsNullOrWhiteSpace(x)) Then
                Return Result
            End If

            ' Blank entries are filtered out of the IN list.
            Dim sqlstring = "SELECT DISTINCT PK_Utilizador, EMail FROM Utilizador WHERE EMail IN " & UtilService.BuildIN(emails.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))

            Dim dt As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, sqlstring, SQL.EmptyParam)

            If dt.Rows.Count = 0 Then Return Result

            ' Grouped by the e-mail as stored in the database, so one e-mail can map to several
            ' user ids.
            Return dt.AsEnumerable() _
               .GroupBy(Function(x) DataRows.Try(x, "Email")) _
               .ToDictionary(Function(x) x.Key, Function(z) z.[Select](Function(r) DataRows.Try(r, "PK_Utilizador", 0)).ToList())

        End Function


        Public Shared Function HashNomesUtilizadores(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)

            ' For each user id, the teacher's name through the link is used first, and
            ' NomesUtilizadores is used for ids that had no link. Ids are processed in chunks of
            ' 2000.
            Dim result As New Dictionary(Of Integer, String)

            If Not ids.HasItems Then
                Return result
            End If

            Dim servicoUtil = New UtilService()


            For Each sublist In servicoUtil.GetSplittedList(ids, 2000)

                Dim dt = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador & " Fk_Utilizador", DALIDENT.Professor.Columns.Nome & " Nome") _
                                           .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
                                           .InnerJoin(DALIDENT.Professor.Pk_ProfessorColumn, DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn) _
                                           .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador) _
                                           .In(sublist) _
                                           .ExecuteDataSet() _
                                           .Tables(0)


                For Each nr As DataRow In dt.Rows
                    ' For a user linked to several teachers, the last row read sets the name.
                    result(DataRows.Try(nr, "Fk_Utilizador", 0)) = DataRows.Try(nr, "Nome")
                Next

                'verifica se mudou apos a leitura
                Dim remaining = sublist.Except(DataTables.Distinct(dt, "Fk_Utilizador"))
                ' The names table is queried only when some ids in the chunk got no teacher name.
                If Not remaining.Any Then
                    Continue For
                End If
                'procura nomes de utilizadores pela tabla de nomes
                Dim nomes As DataTable = SQL.Q(BdItem.UTILIZADORES_GALMELIO, StringExt.FormatWith("SELECT Fk_Utilizador, Nome FROM NomesUtilizadores WHERE FK_Utilizador IN {0} ", UtilService.BuildIN(remaining, "")), SQL.EmptyParam)

                ' Fills names only for ids that the teacher query did not return.
                For Each nr As DataRow In nomes.Rows
                    result(DataRows.Try(nr, "Fk_Utilizador", 0)) = DataRows.Try(nr, "Nome")
                Next

            Next

            Return result
        End Function

        ''' <summary>
        ''' True when more than one login shares this e-mail.
        ''' </summary>
        Public Shared Function HasManyLogins(email As String) As Boolean
            Return SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select Login from utilizador where email = @p1", SQL.Parameter("p1", email)).Rows.Count > 1
        End Function
        ''' <summary>
        ''' Returns the first login found for the e-mail, or "" when none is found.
        ''' </summary>
        Public Shared Function GetLoginByEmail(email As String) As String
            Return SQL.Q(BdItem.UTILIZADORES_GALMELIO, "select Login from utilizador where email = @p1", SQL.Parameter("p1", email)).FirstCell("")
        End Function


        'quando o login caduca
        Public Shared Sub DesativarUtilizadoresComLoginCaducado(task As String)
            'verificar utilizadores com perfil de supervisor
            Dim utilizadores = DataTables.ToTypedList(Of DadosUtilizador)(SQL.Q(BdItem.UTILIZADORES_GALMELIO, "SELECT DISTINCT Utilizador.PK_Utilizador AS IdUtilizador, Utilizador.Login, NomesUtilizadores.Nome As NomeUtilizador, Utilizador.Email, MAX(Utilizador.DataAlteracaoPassword) AS DataAlteracaoPass, CAST(0 AS bit) AS Desativar, aplicacao.Nome as NomeAplicacao, UtilizadorNoPerfil.PK_UtilizadorNoPerfil As IdUtilizadorNoPerfil " &
                                         "FROM PerfilDaAplicacao " &
                                         "INNER JOIN aplicacao on PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao " &
                                         "INNER JOIN UtilizadorNoPerfil on FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao " &
                                         "LEFT JOIN NomesUtilizadores on NomesUtilizadores.FK_Utilizador = UtilizadorNoPerfil.FK_Utilizador " &
                                         "INNER JOIN Utilizador on PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador " &
                                         "LEFT JOIN UtilizadorDesativado on UtilizadorDesativado.IdUtilizador = UtilizadorNoPerfil.FK_Utilizador " &
                                         "WHERE PerfilDaAplicacao.nome = 'Supervisor' " &
                                         "AND ( UtilizadorDesativado.IdUtilizador IS NULL OR (UtilizadorDesativado.IdUtilizador = UtilizadorNoPerfil.FK_Utilizador AND UtilizadorDesativado.DeletedBy IS NOT NULL)) " &
                                         "GROUP BY Utilizador.PK_Utilizador, Utilizador.Login, NomesUtilizadores.Nome, Utilizador.Email,aplicacao.Nome,UtilizadorNoPerfil.PK_UtilizadorNoPerfil", SQL.EmptyParam))

            ' The query returns one row per Supervisor role membership, per application. It
            ' excludes users listed in UtilizadorDesativado unless that entry has DeletedBy set.
            ' With no supervisors the method does nothing.
            If Not utilizadores.Any() Then
                Exit Sub
            End If


            ' Holds one row per user, taken from the first row of that user's group, with
            ' NomeAplicacao replaced by the joined application names.
            Dim cc As New List(Of DadosUtilizador)

            ' Maps application names to the names shown in the notification. Applications not in
            ' the map are shown as they are.
            Dim mAplicacaoAPIAplicacao As New Dictionary(Of String, String)
            mAplicacaoAPIAplicacao.Add("GestPessoalAcores", "GalmelioPessoal")
            mAplicacaoAPIAplicacao.Add("GestRecursosAcores", "GalmelioPessoal")
            mAplicacaoAPIAplicacao.Add("Fundo Social Europeu", "GalmelioFSE")
            mAplicacaoAPIAplicacao.Add("CIBE", "GalmelioInventário")

            ' Platform applications are left out of the listed names, and their role rows are
            ' never deleted below.
            Dim galmelioPlataforma() As String = {"Legis", "GalmelioCorreio"}

            For Each cu In utilizadores.GroupBy(Function(x) x.IdUtilizador)
                If cc.Contains(cu.First()) Then
                    Continue For
                End If

                Dim nomesAplicacoes As New List(Of String)

                'como obteremos para os que apenas são supervisores de plataforma?
                'com a correção para utilizadores dos correios e do legis, evita ter que os verificar, mas assumo que façam login
                Dim Aplicacoes As List(Of String) = cu.Select(Function(x) x.NomeAplicacao).Where(Function(z) Not Lists.IsIn(z, galmelioPlataforma)).ToList()
                ' Each application name is mapped before Distinct. For example, GestPessoalAcores
                ' and GestRecursosAcores both become GalmelioPessoal and are listed once.
                Aplicacoes.ForEach(Sub(x) nomesAplicacoes.Add(If(mAplicacaoAPIAplicacao.ContainsKey(x), mAplicacaoAPIAplicacao(x), x)))
                ' The first row is the same object held in utilizadores, so that row's
                ' NomeAplicacao also holds the joined text when the deletion filter reads it
                ' later.
                cu.First().NomeAplicacao = String.Join(", ", nomesAplicacoes.Distinct().ToList())

                cc.Add(cu.First())
            Next


            'Verificar a correção para não recorrer ao último menu acedido, mas ao último login ok
            Dim UtilizadoresSupervisoresAplicacoes As List(Of Integer) = cc.Select(Function(x) x.IdUtilizador).ToList()

            Dim dUtilizadorAcesso As Dictionary(Of Integer, DateTime) = New Dictionary(Of Integer, DateTime)()

            ' Fills the dictionary with each user's latest access date found across several access
            ' tables.
            GetUltimoAcessoSupervisoresAplicacoes(dUtilizadorAcesso, UtilizadoresSupervisoresAplicacoes)


            ' The threshold is the date two calendar months before today.
            Dim ultimoAcesso As DateTime = Today.AddMonths(-2).Date

            For Each u As DadosUtilizador In cc
                Dim existeAcesso As Boolean = dUtilizadorAcesso.ContainsKey(u.IdUtilizador)

                ' A recorded access strictly after the threshold keeps the user. A user with no
                ' recorded access is judged by the password change date, which may equal the
                ' threshold.
                If existeAcesso AndAlso dUtilizadorAcesso(u.IdUtilizador).Date > ultimoAcesso Then
                    Continue For
                End If

                If Not existeAcesso AndAlso u.DataAlteracaoPass.Date >= ultimoAcesso Then
                    Continue For
                End If


                u.Desativar = True
            Next

            ' When nobody is due for deactivation, no role is removed and no message is sent.
            If Not cc.Any(Function(x) x.Desativar) Then
                Exit Sub
            End If

            Dim Desativar As List(Of DadosUtilizador) = cc.FindAll(Function(x) x.Desativar).ToList()

            ' If every supervisor would be deactivated, nothing is removed. Instead, a message
            ' stating that there is no active supervisor is sent with an empty recipient array.
            If Desativar.Count = cc.Count Then

                Dim AppService As New EscolaService()
                ' The school name used in the subject comes from school record 1.
                Dim app As DALIDENT.Escola = AppService.TryGetDadosEscola(1)
                Dim Escola As String = app.NomeEscola

                Dim emailS As New GalmelioDal.Utils.EmailService()
                Dim Assunto As String = String.Format("{0} - Supervisores desativados", Escola)
                Dim Mensagem As String = "Não há utilizadores com perfil de supervisor ativo."

                emailS.Send(Assunto, Mensagem, New GalmelioDal.Utils.EmailService.EMAILS(0) {})
            Else
                'alterar para remover o utilizador do perfil supervisor mas apenas num dos links do painel Sistema
                Dim uAtributo = New MembershipRolesProfiles.UserAdministration(SQL.GetConnectionString(BdItem.UTILIZADORES_GALMELIO), Membership.ApplicationName, 1)
                If uAtributo Is Nothing Then
                    Exit Sub
                End If
                Dim logService As New EnsinoBasico.LogService("", "")
                ' Deletes the role-membership rows of the deactivated users, except rows whose
                ' application is a platform application.
                DeleteUtilizadorNoPerfil(utilizadores.Where(Function(x) Desativar.Any(Function(d) d.IdUtilizador = x.IdUtilizador) AndAlso Not Lists.IsIn(x.NomeAplicacao, galmelioPlataforma)).Select(Function(x) x.IdUtilizadorNoPerfil).ToList())
                Dim lUsersPerfilAplicacao = New Dictionary(Of String, String)()
                ' Each deactivation is logged. The notification map is keyed by display name, or
                ' by login when the name is blank, and the first entry for a name wins.
                For Each uaa As DadosUtilizador In Desativar
                    logService.SetLog("Removeu o perfil 'Supervisor' do utilizador com login caducado", "UserName:{0} ProviderUserKey:{1}".FormatWith(uaa.Login, uaa.IdUtilizador), Nothing, "")

                    If String.IsNullOrWhiteSpace(uaa.NomeUtilizador) Then
                        uaa.NomeUtilizador = uaa.Login
                    End If

                    If Not lUsersPerfilAplicacao.ContainsKey(uaa.NomeUtilizador) Then
                        lUsersPerfilAplicacao(uaa.NomeUtilizador) = uaa.NomeAplicacao
                    End If
                Next

                Dim Assunto As String = "Utilizador(es) desativado(s)"
                Dim lUsers As List(Of String) = New List(Of String)()
                lUsers.Add("Como medida de segurança, o perfil de supervisor foi removido aos utilizadores abaixo indicados, por não acederem nessa capacidade há mais de dois meses: ")
                For Each dUser As KeyValuePair(Of String, String) In lUsersPerfilAplicacao
                    lUsers.Add($"{dUser.Key} ({dUser.Value})")
                Next
                Dim Mensagem As String = String.Join(Environment.NewLine, lUsers)
                Dim Act = New MensagensService()

                ' The notice goes only to the supervisors who remain active.
                Act.EnviaMensagemByGalmelioByEmails(cc.FindAll(Function(x) Not x.Desativar).Select(Function(x) x.Email).ToList(), Assunto, Mensagem)
            End If


        End Sub
        ''' <summary>
        ''' Collects the latest access from five tables in the access-control database and from
        ''' D_ControloAcessos in two other databases. Each call keeps the later date per user.
        ''' </summary>
        Private Shared Sub GetUltimoAcessoSupervisoresAplicacoes(ByRef dUtilizadorAcesso As Dictionary(Of Integer, DateTime), idsUtilizadores As List(Of Integer))
            Dim aplicacoes As List(Of String) = New List(Of String)({"ControloAcessos", "ControloAcessosContabilidade", "ControloAcessosFSE", "ControloAcessosPessoal", "ControloAcessosSase"})

            For Each a As String In aplicacoes
                GetUltimoAcessoSupervisoresAplicacoes(dUtilizadorAcesso, idsUtilizadores, BdItem.CONTROLO_ACESSOS, a)
            Next

            Dim dGalmelioSupervisores As String = "D_ControloAcessos"

            GetUltimoAcessoSupervisoresAplicacoes(dUtilizadorAcesso, idsUtilizadores, BdItem.DIRECAO_FINANCAS_OE, dGalmelioSupervisores)
            GetUltimoAcessoSupervisoresAplicacoes(dUtilizadorAcesso, idsUtilizadores, BdItem.DOCUMENTOSOUT, dGalmelioSupervisores)

        End Sub
        Private Shared Sub GetUltimoAcessoSupervisoresAplicacoes(ByRef dUtilizadorAcesso As Dictionary(Of Integer, DateTime), idsUtilizadores As List(Of Integer), bd As BdItem, nomeTabela As String)

            ' A probe query. If the table or database is unavailable, that source is skipped
            ' silently.
            Try
                SQL.Q(bd, "SELECT TOP 1 * FROM {0}".FormatWith(nomeTabela), SQL.EmptyParam)

            Catch ex As Exception
                Exit Sub
            End Try

            ' The ids are joined into the IN list. Callers pass the ids of cc, which holds at
            ' least one user when this is reached.
            Dim strSql As String = "select fk_utilizador, max(DataEntrada) ultimaEntrada from " & nomeTabela & " where fk_utilizador in (" & String.Join(", ", idsUtilizadores) & ") group by fk_utilizador"

            Using dt As DataTable = SQL.Q(bd, strSql, SQL.EmptyParam)
                For Each ua As DataRow In dt.Rows
                    Dim idUtilizador As Integer = DataRows.Try(ua, "fk_utilizador", 0)
                    ' Only the date part is kept, and a null date becomes 1900-01-01.
                    Dim ultimoAcesso As DateTime = DataRows.Try(Of DateTime)(ua, "ultimaEntrada", New DateTime(1900, 1, 1)).Date

                    ' Keeps the later date across sources. For example, an access on day 10 from
                    ' one table and on day 3 from the next leaves day 10.
                    If dUtilizadorAcesso.ContainsKey(idUtilizador) AndAlso dUtilizadorAcesso(idUtilizador) > ultimoAcesso Then
                        Continue For
                    End If

                    dUtilizadorAcesso(idUtilizador) = ultimoAcesso
                Next
            End Using


        End Sub
        ''' <summary>
        ''' Deletes role-membership rows in statements of at most 1000 ids each.
        ''' </summary>
        Private Shared Sub DeleteUtilizadorNoPerfil(idsUsersNoPerfil As List(Of Integer))
            Dim servicoUtil = New UtilService()

            Dim tamanhoDatasAbrangenciaLista = 1000

            For Each sublist In servicoUtil.GetSplittedList(idsUsersNoPerfil, tamanhoDatasAbrangenciaLista)
                Dim sqlDelete As String = "DELETE FROM UtilizadorNoPerfil WHERE PK_UtilizadorNoPerfil IN (" & Lists.ToCsv(sublist) & ")"
                SQL.X(BdItem.UTILIZADORES_GALMELIO, sqlDelete, SQL.EmptyParam)
            Next

        End Sub

        ''' <summary>
        ''' Row shape for the supervisor query. Its property names match the column aliases in that
        ''' SQL, and Desativar starts False there and is set during evaluation.
        ''' </summary>
        Private Class DadosUtilizador
            Public Property IdUtilizador As Integer
            Public Property Login As String
            Public Property NomeUtilizador As String
            Public Property Email As String
            Public Property DataAlteracaoPass As DateTime
            Public Property Desativar As Boolean
            Public Property NomeAplicacao As String
            Public Property IdUtilizadorNoPerfil As Integer
        End Class

    End Class
End Namespace
