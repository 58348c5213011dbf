' Links a staff record to a login account, a teacher record and a stored user name, and saves a
' staff member's service-time history. SaveRegistoUtilizador is the entry point for registration.
' It resolves profile ids by name and calls SavePessoalComoUtilizador to find, reuse or create the
' login and grant profiles. For a teacher with a usable NIF, it then creates the teacher record,
' the user–teacher link and the name row. SincronizaNomeUtilizadorEDocente later copies the staff
' name into the user-name and teacher tables. GravaPessoalTempoServico logs differences against
' the stored row before overwriting it, so those comparisons must happen before the assignments
' that replace the old values.
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Utilizadores

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' Copies the staff record's name into the user-name table and the teacher record. It
        ''' returns True only when at least one of them was actually written.
        ''' </summary>
        Public Function SincronizaNomeUtilizadorEDocente(PKPessoal As Integer, LogUtilizadorIP As String) As Boolean
            'nome da ficha de pessoal é guardado em nome de utilizador e nome de docente
            Dim bChanges As Boolean = False

            ' A missing staff record or a blank trimmed name ends the method with False, with
            ' nothing written or logged.
            Dim oPessoal As New DALPESSOAL.Pessoal(PKPessoal)
            If oPessoal.IsNew Then Return False

            Dim Nome As String = Trim(oPessoal.Nome & "")
            If Nome = "" Then Return False

            'garante que o nome é searavel (com maiusculas/minusculas
            Dim NomeComMaiuscMinusc As String = If(Nome = Nome.ToUpper(), GLOBAL_.UtilService.ToProperCase(Nome), Nome)

            'valida se sql tem que ser atualizado
            Dim FKUtilizador As Integer = oPessoal.Fk_TabelaUtilizadores
            ' The user-name table is touched only when the staff record points to a login. A
            ' pointer of 0 or less skips straight to the teacher step.
            If FKUtilizador > 0 Then
                ' UPDATE DO SQL NomesUtilizadores ( TABELA NÃO CONTROLADA PELO SUBSONIC )
                Dim dtB As DataTable = SQL.Q(BdItem.Administration, "SELECT Nome FROM NomesUtilizadores WHERE (FK_Utilizador = @FKUtil)",
                                             SQL.Parameter("FKUtil", FKUtilizador))

                If dtB.Rows.Count > 0 Then
                    ' The comparison is case-sensitive on trimmed values. If any row for this user
                    ' differs, the UPDATE below rewrites every row with that FK_Utilizador, not
                    ' just the differing one.
                    Dim bNomeNaoExiste As Boolean = dtB.Rows.Cast(Of DataRow).Any(Function(x) Trim(x("Nome")) <> Nome)
                    If bNomeNaoExiste Then
                        ' The ModifiedBy value is the fixed "S.N.U.D.-" prefix plus the caller's
                        ' log text, cut to 50 characters by Left.
                        SQL.X(BdItem.Administration, "UPDATE NomesUtilizadores SET Nome = @Nome, ModifiedOn = GETDATE(), ModifiedBy = @Log WHERE (FK_Utilizador = @FKUtil)",
                              SQL.Parameter("Nome", Nome),
                              SQL.Parameter("Log", Left("S.N.U.D.-" & LogUtilizadorIP, 50)),
                              SQL.Parameter("FKUtil", FKUtilizador))
                        bChanges = True
                    End If
                End If
            End If

            'docente
            Try
                ' The whole teacher step sits inside a Try that swallows any exception, including
                ' one from Save. A failure here leaves bChanges as the user-name step set it.
                Dim FkDocente As Integer = (New PessoalServiceNew()).GetFKDocenteDoIdent(PKPessoal)
                If FkDocente > 0 Then
                    Dim oProfessor = New DALIDENT.Professor(FkDocente)
                    ' Teachers flagged as deleted are skipped. A null Apagado counts as not
                    ' deleted.
                    If Not oProfessor.IsNew AndAlso Not (oProfessor.ApagadoHasValue AndAlso oProfessor.Apagado = True) Then
                        ' This comparison ignores case, unlike the user-name one above. A name
                        ' that differs only in letter case leaves the teacher record untouched.
                        Dim bNomeNaoExiste As Boolean = Not String.Equals(Trim(oProfessor.Nome & ""), Nome, StringComparison.OrdinalIgnoreCase)
                        If bNomeNaoExiste Then
                            oProfessor.Nome = NomeComMaiuscMinusc
                            ' The audit string is built to fit the MaxLength of the ModifiedBy
                            ' column.
                            oProfessor.Save(EnsinoBasico.UtilService.BuildBySubSonic("INOVAR-PESSOAL", LogUtilizadorIP, DALIDENT.Professor.ModifiedByColumn.MaxLength))
                            bChanges = True
                        End If
                    End If
                End If
            Catch ex As Exception
                'sem docente associado ao ficheiro do pessoal, nada a fazer
            End Try

            'registo de log
            If bChanges Then
                ' A log entry is written only when something changed. It records the staff key,
                ' the user key (0 if there was none) and the raw name.
                Dim tgServ As New TabelasGeraisService()
                tgServ.SaveRegistoLOG(DateTime.Now.Year, "SINCRONIZOU NOME UTILIZADOR/DOCENTE",
                                      "PK_Pessoal:'" & PKPessoal & "'; FK_Utilizador:'" & FKUtilizador & "'; Nome:'" & Nome & "'", Nothing, LogUtilizadorIP)
            End If

            Return bChanges
        End Function


        ''' <summary>
        ''' Registers a staff member as a login user and, for teachers, as a teacher record with a
        ''' link to that login. Failures along the way are not reported to the caller. Each step
        ''' simply stops when the previous one returned 0.
        ''' </summary>
        Public Sub SaveRegistoUtilizador(PKPessoal As Integer, Nome As String, NumContribuinte As String, NumeroIdentificacao As String, EmailPessoal As String, EmailInstitucional As String, Docente As Boolean, LogUtilizadorIP As String, NumeroProcesso As Integer, TelemovelInstitucional As String)
            'reserva o fk_pessoal
            Dim PKUtilizador As Integer
            Dim NIF As String = NumContribuinte
            Dim NIFValido As Boolean

            'vai mudar os perfis de docente, não docente e pessoal docente
            Dim IDAplicacaoGestPessoal As Integer = getPKDaAplicacao("GestPessoalAcores")
            Dim IDAplicacaoInovarAlunos As Integer = getPKDaAplicacao("InovarAlunos")
            Dim IDPerfilAplicaoPessoalDocente As Integer = getPKPerfilDaAplicacao(IDAplicacaoGestPessoal, "Docente")
            Dim IDPerfilAplicaoPessoalNaoDocente As Integer = getPKPerfilDaAplicacao(IDAplicacaoGestPessoal, "Não Docente")
            Dim IDPerfilAplicaoAlunosDocente As Integer = getPKPerfilDaAplicacao(IDAplicacaoInovarAlunos, "Pessoal Docente")

            ' This is always called with Novo=True and PKUtilizador=0. The login is therefore
            ' looked up by NIF or created, and the existing-user branch of
            ' SavePessoalComoUtilizador is not reached from here.
            PKUtilizador = SavePessoalComoUtilizador(IDPerfilAplicaoAlunosDocente, IDPerfilAplicaoPessoalDocente, IDPerfilAplicaoPessoalNaoDocente, NIF, True, PKPessoal, Docente, 0, EmailPessoal, LogUtilizadorIP)
            ' The NIF counts as usable only when a login was obtained and the trimmed NIF has more
            ' than two characters. For example, "12" fails even if a login exists.
            NIFValido = (PKUtilizador <> 0) AndAlso (Len(Trim(NIF)) > 2)
            ' Non-teachers stop here: they get a login and profile but no teacher record.
            If NIFValido AndAlso (Docente) Then 'SO CRIA DOCENTE SE FUNCIONÁRIO DOCENTE
                Dim oProfessorService As New TalroZo.EnsinoBasico.ProfessorService()
                Dim lstProfessores As List(Of DTOProfessores) = oProfessorService.DaListaProfessores(1)

                ' Creation is skipped when any listed teacher's NumeroIdentificacao equals the
                ' NIF. In that case no link or name row is written either.
                If (Not lstProfessores.Exists(Function(x) x.NumeroIdentificacao = NIF)) Then
                    'se o docente existe não volta a criar, caso contrário cria
                    Dim arrNomes = Split(Nome, " ")
                    ' The short name is the first word plus the last word of Nome split on single
                    ' spaces. For example, "X Y Z" gives "X Z". A one-word name "X" gives "X "
                    ' with a trailing space.
                    Dim NomeAbrev As String = arrNomes(0) & " " & If(UBound(arrNomes) >= 1, arrNomes(UBound(arrNomes)), "")

                    Dim DocNovo As New DTOProfessores(Nome, NomeAbrev, NIF, EmailInstitucional, 1, 0, TelemovelInstitucional,
                        NumeroIdentificacao, False, PKPessoal, False, NumeroProcesso, "")
                    Dim oDocenteService As New TalroZo.EnsinoBasico.DocenteService()
                    Dim NewFk_Professor As Integer = oDocenteService.GravaDocente(DocNovo, "INOVAR-PESSOAL-" & LogUtilizadorIP, "")
                    ' A return of 0 means the teacher was not saved. The link and the name row are
                    ' then not written.
                    If NewFk_Professor <> 0 Then 'se não foi gravado o docente no Inovar Não Grava Utilizador do Docente e informa 
                        'se a ligaçãoUtilizadorProfessor já existe, não grava
                        Dim odnUtilizadorProfessor = New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, NewFk_Professor)
                        Dim odnUtilizador = New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, PKUtilizador)
                        If (odnUtilizadorProfessor.IsNew AndAlso odnUtilizador.IsNew) Then
                            odnUtilizadorProfessor.Fk_Professor = NewFk_Professor
                            odnUtilizadorProfessor.Fk_Utilizador = PKUtilizador
                            odnUtilizadorProfessor.Save("INOVAR-PESSOAL-" & LogUtilizadorIP)

                            Dim sSQLNome As String = "INSERT INTO NomesUtilizadores (FK_Utilizador, Nome, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                            sSQLNome &= "VALUES (@IDUtil, @Nome, GETDATE(), @user, GETDATE(), @user)"

                            ' The name row is inserted only when this user has none yet. This
                            ' keeps one row per user and avoids a duplicate.
                            Dim dtNomeExiste As DataTable = SQL.Q(BdItem.Administration, "SELECT PK_NomeUtilizador FROM NomesUtilizadores WHERE (FK_Utilizador = @IDUtil)",
                                                                  SQL.Parameter("IDUtil", PKUtilizador))

                            If dtNomeExiste.Rows.Count = 0 Then
                                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), sSQLNome,
                                      SQL.Parameter("IDUtil", PKUtilizador),
                                      SQL.Parameter("Nome", Nome),
                                      SQL.Parameter("user", Mid("INOVAR-PESSOAL-" & LogUtilizadorIP, 1, 50)))
                            End If
                        End If
                    End If 'NewFk_Professor <> 0
                End If 'If (Not lstProfessores.Exists(Function(x) x.NumeroIdentificacao = NIF))
            End If 'If NIFValido AndAlso (Docente)

        End Sub

        ''' <summary>
        ''' Atualiza os dados de uma ficha de pessoal lidos através do CC-reader
        ''' </summary>
        Public Sub UpdateFichaPessoalPeloCCReader(PkPessoal As Integer, Nome As String, Sexo As String, DataNas As String,
                                                  NumeroIdentificacao As String, DataValBI As String, Nacionalidade As Integer, Distrito As Integer, Concelho As Integer, Freguesia As Integer,
                                                  Morada As String, IdCodPostal As Integer, NIF As Integer, LogUtilizadorIP As String,
                                                  NumUtenteSaude As String, numeroSS As String, nomeFiliacao1 As String, nomeFiliacao2 As String)
            ' An unknown staff key returns silently without logging.
            Dim oPessoal As New DALPESSOAL.Pessoal(PkPessoal)
            If (oPessoal.IsNew) Then Return

            Dim tgServ As New TabelasGeraisService()
            ' The log is written before the changes. It therefore records the old name and process
            ' number, not the values read from the card.
            tgServ.SaveRegistoLOG(System.DateTime.Now.Year, "ATUALIZOU FUNCIONARIO CC READER", "Atualizou Funcionário PK:" & PkPessoal & " Nome:" & oPessoal.Nome & " Processo:" & oPessoal.Numproc & "", Nothing, LogUtilizadorIP)

            oPessoal.Nome = Nome
            oPessoal.Sexo = Sexo
            ' The birth date is replaced only when the text is non-empty and parses as a date, and
            ' the time part is dropped. Otherwise the stored date is kept.
            If DataNas <> "" AndAlso IsDate(DataNas) Then oPessoal.Data_Nas = GLOBAL_.UtilService.CDateMinha(DataNas).Date()
            oPessoal.NumeroIdentificacao = NumeroIdentificacao
            ' Same rule as the birth date: an empty or unparsable validity date keeps the stored
            ' one.
            If DataValBI <> "" AndAlso IsDate(DataValBI) Then oPessoal.Data_Val = GLOBAL_.UtilService.CDateMinha(DataValBI).Date()
            ' From here on, every field is overwritten unconditionally. An empty string from the
            ' reader replaces stored text.
            oPessoal.Nacionalidade = Nacionalidade
            oPessoal.Distrito = Distrito
            oPessoal.Concelho = Concelho
            oPessoal.Freguesia = Freguesia
            oPessoal.Morada = Morada
            oPessoal.Id_CodPostal = IdCodPostal
            oPessoal.Cf = NIF
            oPessoal.NumeroBeneficiarioSistSaude = NumUtenteSaude
            oPessoal.NumeroSSDescontaCGA = numeroSS
            oPessoal.Filiacao1 = nomeFiliacao1
            oPessoal.Filiacao2 = nomeFiliacao2
            oPessoal.Save(LogUtilizadorIP)
        End Sub


        ''' <summary>
        ''' Credentials may be created or changed only when the membership provider is not the one
        ''' named "LdapMembershipProvider" and the hub client is not configured. With either set,
        ''' logins are not created here.
        ''' </summary>
        Private Function CanEditCredentials() As Boolean
            Return (System.Web.Security.Membership.Provider.Name <> "LdapMembershipProvider") AndAlso Not AuthHub.AuthHubClient.IsConfigured()
        End Function

        ''' <summary>
        ''' Returns the login key linked to the staff record, or 0 when nothing was linked. A return
        ''' of 0 covers an empty or "0" NIF, credential editing being disabled, a conflict with
        ''' another staff record, or an unknown existing key. On success the staff record's
        ''' Fk_TabelaUtilizadores points at the returned key.
        ''' </summary>
        Private Function SavePessoalComoUtilizador(IDPerfilAplicaoAlunosDocente As Integer, IDPerfilAplicaoPessoalDocente As Integer, IDPerfilAplicaoPessoalNaoDocente As Integer, NIF As String, Novo As Boolean, PKPessoal As Integer, Docente As Boolean, PKUtilizador As Integer, Email As String, LogUtilizadorIP As String) As Integer
            Dim res As Integer
            Dim sSql As String = ""

            If (NIF = "") Or (NIF = "0") Then Return 0
            If (Not CanEditCredentials()) Then Return 0
            If Novo Then 'Pessoal Novo

                'vai validar se já existe o utilizador.
                Dim oUtil As System.Web.Security.MembershipUser = System.Web.Security.Membership.GetUser(NIF)

                If (oUtil IsNot Nothing) Then 'já existe o utilizador...vai validar se está associado a mais do que um ID_Pessoal e apresentar ao utilizador para decidir...
                    'Verifica se o IDUtilizador já está associado a outro PKPessoal...
                    Dim IDUtil As Integer = InovarMembership.GetPkUtilizador(oUtil.UserName)
                    ' If this login already belongs to a different staff record, nothing is
                    ' changed and 0 is returned.
                    If ConflitoUtilizadorNoutraFicha(IDUtil, PKPessoal, NIF) Then
                        Return 0
                    Else
                        'vai atualizar o perfil conforme está docente ou não...
                        If Docente Then
                            ' The profile is inserted only if the user lacks it. This avoids a
                            ' duplicate UtilizadorNoPerfil row when registration runs again.
                            If Not VerificaUtilizadorDoPerfil(IDUtil, IDPerfilAplicaoPessoalDocente) Then
                                sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@PKUtil, @IDPerfilAplicaoPessoalDocente, 1)"
                                SQL.X(BdItem.Administration,
                                      sSql,
                                      SQL.Parameter("PKUtil", IDUtil),
                                      SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente)
                                     )
                            End If
                        Else
                            If Not VerificaUtilizadorDoPerfil(IDUtil, IDPerfilAplicaoPessoalNaoDocente) Then
                                sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@PKUtil, @IDPerfilAplicaoPessoalNaoDocente, 1)"
                                SQL.X(BdItem.Administration,
                                      sSql,
                                      SQL.Parameter("PKUtil", IDUtil),
                                      SQL.Parameter("IDPerfilAplicaoPessoalNaoDocente", IDPerfilAplicaoPessoalNaoDocente)
                                     )
                            End If
                        End If
                        'Vai atualizar o utilizador no pessoal
                        Dim oPessoal As New DALPESSOAL.Pessoal(PKPessoal)
                        ' The staff record is saved only if it exists. The key is still returned
                        ' when the staff key is unknown.
                        oPessoal.Fk_TabelaUtilizadores = IDUtil
                        If Not oPessoal.IsNew Then oPessoal.Save(LogUtilizadorIP)
                        Return IDUtil
                    End If

                Else 'não existe utilizador...vai começar por validar se já não existe algum pessoal com este nif...
                    ' For a teacher without a login named after the NIF, the login already linked
                    ' to a teacher record is reused before any new account is created.
                    If Docente Then
                        'Antes de criar um novo utilizador, precisa de reactivar e encontrar um utilizador e se já estiver associado a outro PKPessoal, pergunta ao utilizador...
                        Dim fk_utilizador As Integer = GetIDUtilizadorProfessorDoIdent(CInt(NIF))
                        If fk_utilizador <> 0 Then
                            If ConflitoUtilizadorNoutraFicha(fk_utilizador, PKPessoal, NIF) Then
                                Return 0
                            End If

                            If fk_utilizador <> 0 Then
                                ' A reused teacher login gets only the staff-side teacher profile
                                ' here. The student-side profile is granted only to newly created
                                ' accounts below.
                                If Not VerificaUtilizadorDoPerfil(fk_utilizador, IDPerfilAplicaoPessoalDocente) Then
                                    sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@fkUtil, @IDPerfilAplicaoPessoalDocente, 1)"
                                    SQL.X(BdItem.Administration,
                                          sSql,
                                          SQL.Parameter("fkUtil", fk_utilizador),
                                          SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente)
                                         )
                                End If
                                Dim opessoal = New DALPESSOAL.Pessoal(PKPessoal)
                                opessoal.Fk_TabelaUtilizadores = fk_utilizador

                                If Not opessoal.IsNew Then
                                    opessoal.Save(LogUtilizadorIP)
                                End If
                                Return fk_utilizador
                            End If
                        End If
                    End If


                    'reservar o login do self-service associado ao r_pessoal-contribuinte-fiscal
                    Dim PasswordInicial As String = System.Web.Security.Membership.GeneratePassword(
                        Math.Max(System.Web.Security.Membership.MinRequiredPasswordLength, 16),
                        System.Web.Security.Membership.MinRequiredNonAlphanumericCharacters)
                    ' A blank email is replaced by a fixed placeholder address so that CreateUser
                    ' receives a value.
                    Dim cu As System.Web.Security.MembershipUser = System.Web.Security.Membership.CreateUser(NIF, PasswordInicial, If(Trim(Email) = "", "no.email@nowhere.com", Email))
                    ' The provider user key is assumed to convert to an integer. That integer is
                    ' the value stored in the staff record and the profile tables.
                    Dim IDUtil As Integer = CInt(cu.ProviderUserKey)
                    Dim op2 As New DALPESSOAL.Pessoal(PKPessoal)
                    op2.Fk_TabelaUtilizadores = IDUtil
                    If Not op2.IsNew Then op2.Save(LogUtilizadorIP) 'not op2.IsNew is TRUE in some exceptional cases when it will throw an error on save
                    'ADICIONA O UTILIZADOR AO PERFIL
                    If Docente Then
                        sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@IDUtil, @IDPerfilAplicaoPessoalDocente, 1)"
                        SQL.X(BdItem.Administration,
                              sSql,
                              SQL.Parameter("IDUtil", IDUtil),
                              SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente)
                             )
                        sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@IDUtil, @IDPerfilAplicaoAlunosDocente, 1)"
                        SQL.X(BdItem.Administration,
                              sSql,
                              SQL.Parameter("IDUtil", IDUtil),
                              SQL.Parameter("IDPerfilAplicaoAlunosDocente", IDPerfilAplicaoAlunosDocente)
                             )
                    Else
                        sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@IDUtil, @IDPerfilAplicaoPessoalNaoDocente, 1)"
                        SQL.X(BdItem.Administration,
                              sSql,
                              SQL.Parameter("IDUtil", IDUtil),
                              SQL.Parameter("IDPerfilAplicaoPessoalNaoDocente", IDPerfilAplicaoPessoalNaoDocente)
                             )
                    End If
                    ' The name stored is the one read from the staff record, not a caller-supplied
                    ' value. SaveNomeUtilizador skips a blank name.
                    SaveNomeUtilizador(IDUtil, op2.Nome, LogUtilizadorIP)
                    Return IDUtil
                End If
            Else
                'ATUALIZAR UTILIZADOR EXISTENTE
                If (Not CheckPkUtilizadorExiste(PKUtilizador)) Then Return 0
                If (ConflitoUtilizadorNoutraFicha(PKUtilizador, PKPessoal, NIF)) Then Return 0
                If Docente Then
                    If Not VerificaUtilizadorDoPerfil(PKUtilizador, IDPerfilAplicaoPessoalDocente) Then
                        sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@PKUtilizador, @IDPerfilAplicaoPessoalDocente, 1)"
                        SQL.X(BdItem.Administration,
                              sSql,
                              SQL.Parameter("PKUtilizador", PKUtilizador),
                              SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente)
                             )
                    End If
                Else
                    If Not VerificaUtilizadorDoPerfil(PKUtilizador, IDPerfilAplicaoPessoalNaoDocente) Then
                        sSql = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@PKUtilizador, @IDPerfilAplicaoPessoalNaoDocente, 1)"
                        SQL.X(BdItem.Administration,
                              sSql,
                              SQL.Parameter("PKUtilizador", PKUtilizador),
                              SQL.Parameter("IDPerfilAplicaoPessoalNaoDocente", IDPerfilAplicaoPessoalNaoDocente)
                             )
                    End If
                End If

                ' The link is saved only when the staff record exists, but the name row is still
                ' attempted from the loaded record's name.
                Dim opessoal = New DALPESSOAL.Pessoal(PKPessoal)
                opessoal.Fk_TabelaUtilizadores = PKUtilizador
                If Not opessoal.IsNew Then opessoal.Save(LogUtilizadorIP)
                SaveNomeUtilizador(PKUtilizador, opessoal.Nome, LogUtilizadorIP)
                Return PKUtilizador
            End If
            Return res
        End Function

        ''' <summary>
        ''' Inserts a user-name row only when none exists. An existing row is never updated here;
        ''' renames go through SincronizaNomeUtilizadorEDocente. A key of 0 or a blank name does
        ''' nothing.
        ''' </summary>
        Private Sub SaveNomeUtilizador(ByVal FKUtilizador As Integer, ByVal Nome As String, ByVal UtilizadorLOG As String)
            If FKUtilizador = 0 OrElse Trim(Nome) = "" Then Exit Sub

            Dim tab As DataTable

            Dim sSQL As String = "SELECT PK_NomeUtilizador "
            sSQL = sSQL & "FROM NomesUtilizadores "
            sSQL = sSQL & "WHERE (FK_Utilizador = @FKUtilizador) "
            ' The GROUP BY returns one row per existing name row. Only the row count is used, as
            ' an existence test.
            sSQL = sSQL & "GROUP BY PK_NomeUtilizador"

            tab = SQL.Q(BdItem.Administration, sSQL, _
                        SQL.Parameter("FKUtilizador", FKUtilizador))

            If tab.Rows.Count > 0 Then Exit Sub 'já existe = não é preciso atualizar

            sSQL = "INSERT INTO NomesUtilizadores (FK_Utilizador, Nome, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            sSQL = sSQL & "VALUES (@FKUtilizador, @Nome, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"

            SQL.X(BdItem.Administration, sSQL, _
                  SQL.Parameter("FKUtilizador", FKUtilizador), _
                  SQL.Parameter("Nome", Nome), _
                  SQL.Parameter("UtilizadorLOG", UtilizadorLOG))
        End Sub

#Region "Registo Biografico"

        ''' <summary>
        ''' avaliação: não grava a PK_Avalacao (será feito via GravaAvaliacao) /Insere Vinculos e niveis
        ''' </summary>
        Public Sub GravaPessoalTempoServico(ByVal PK_Pessoal As Integer, ByVal ListaTempoServ As List(Of DTOPessoalTempoServico), ByVal LogUtilizadorIP As String)
            ' Each entry is saved independently and in list order. An exception stops the loop,
            ' but entries already saved stay saved.
            Dim i As DTOPessoalTempoServico
            For Each i In ListaTempoServ
                GravaPessoalTempoServico(PK_Pessoal, i, LogUtilizadorIP)
            Next
        End Sub

        ''' <summary>
        ''' avaliação: não grava a PK_Avalacao (será feito via GravaAvaliacao) /Insere Vinculos e niveis
        ''' </summary>
        ''' <returns> PK_PessoalTempoServico </returns>
        Public Function GravaPessoalTempoServico(ByVal PK_Pessoal As Integer, ByVal R As DTOPessoalTempoServico, ByVal LogUtilizadorIP As String) As Integer
            ' A PK that matches no row gives a new record, which Save inserts. For a new record
            ' the change logging below is skipped entirely.
            Dim g As New DALPESSOAL.PessoalTempoServico(R.PK_PessoalTempoServico)

            If Not g.IsNew Then
                Dim pServNew As New PessoalServiceNew()
                ' This call runs before any field of g is overwritten, so it compares the caller's
                ' values against the stored ones.
                pServNew.CheckAlteracoesTempoServico(PK_Pessoal, g, R, LogUtilizadorIP)
            End If

            ' The old dates are kept as zero-padded day/month/year text, so they can be compared
            ' with R's date strings after g is changed. The comparison is textual. For example, a
            ' stored 1 Sep 2020 becomes "01/09/2020", and an incoming "1/9/2020" counts as a
            ' change and is logged.
            Dim dtInicioAntes As String = ""
            Dim dtFimAntes As String = ""
            If Not g.IsNew Then
                If g.DataInicioHasValue Then dtInicioAntes = Dates.To_ddmmyyyy_ZeroPadded(g.DataInicio)
                If g.DataFimHasValue Then dtFimAntes = Dates.To_ddmmyyyy_ZeroPadded(g.DataFim)
            End If

            g.Fk_Pessoal = PK_Pessoal
            g.Ano = R.Ano
            g.AnoDescricao = R.AnoDescricao
            g.Escola = R.Escola
            ' An empty date string clears the value. Otherwise CDate parses it and .Date drops any
            ' time part.
            If R.DataInicio = "" Then
                g.DataInicioHasValue = False
            Else
                g.DataInicio = CDate(R.DataInicio).Date  'FORMA DE EVITAR OS (PROBLEMAS) DO AUTO TRIM_DATA
            End If
            If R.DataFim = "" Then
                g.DataFimHasValue = False
            Else
                g.DataFim = CDate(R.DataFim).Date
            End If

            g.Aposentacao = R.Aposentacao
            g.Antiguidade = R.Antiguidade
            g.Progressao = R.Progressao
            g.ConcursoAntes = R.ConcursoAntes
            g.ConcursoDepois = R.ConcursoDepois
            g.Observacoes = R.Observacoes
            g.TempoDecorrido = R.Tempo_Decorrido
            g.TempoDescontar = R.Tempo_Descontar
            g.EstaEscola = R.Esta_Escola
            g.Fk_Vinculo = R.FK_Vinculo
            g.Fk_Grupo = R.FK_Grupo
            If R.Data_DR = "" Then
                g.DataDRHasValue = False
            Else
                g.DataDR = CDate(R.Data_DR).Date  'FORMA DE EVITAR OS (PROBLEMAS) DO AUTO TRIM_DATA
            End If
            ' Change logging runs between the two groups of assignments. The dates and
            ' AnoDescricao already hold R's values, but the schedule and new-post fields still
            ' hold the stored values until they are assigned further down. Moving these
            ' assignments above this block would hide every change.
            If Not g.IsNew Then
                Dim pServNew As New PessoalServiceNew()
                If R.DataInicio <> dtInicioAntes OrElse R.DataFim <> dtFimAntes Then
                    ' g.AnoDescricao was already set from R above, so the "before" text shows the
                    ' new description next to the old dates. Both texts are cut to 255 characters.
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - DATAS",
                                        Left("(" & g.AnoDescricao & "); Inicio: " & dtInicioAntes & "; Fim: " & dtFimAntes & "", 255),
                                        Left("(" & R.AnoDescricao & "); Inicio: " & R.DataInicio & "; Fim: " & R.DataFim & "", 255), LogUtilizadorIP)
                End If
                If g.HorarioCompleto <> R.Horario_Completo Then
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - HORARIO",
                                        "(" & R.AnoDescricao & ") H. Completo: " & g.HorarioCompleto & "",
                                        "(" & R.AnoDescricao & ") H. Completo: " & R.Horario_Completo & "", LogUtilizadorIP)
                End If
                If g.HorarioFonteFinanc111 <> R.Horario_FF111 Then
                    ' The funding-source labels in the log come from FFService for the record's
                    ' year. Only the hours values are compared.
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - HORARIO",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_111(R.Ano, "") & ": " & g.HorarioFonteFinanc111 & "",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_111(R.Ano, "") & ": " & R.Horario_FF111 & "", LogUtilizadorIP)
                End If
                If g.HorarioFonteFinanc242 <> R.Horario_FF242 Then
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - HORARIO",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_243(R.Ano, "") & ": " & g.HorarioFonteFinanc242 & "",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_243(R.Ano, "") & ": " & R.Horario_FF242 & "", LogUtilizadorIP)
                End If
                If g.HorarioFonteFinanc123 <> R.Horario_FF123 Then
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - HORARIO",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_123(R.Ano, 12, "") & ": " & g.HorarioFonteFinanc123 & "",
                                        "(" & R.AnoDescricao & ") FF " & FFService.GetFF_123(R.Ano, 12, "") & ": " & R.Horario_FF123 & "", LogUtilizadorIP)
                End If

                Dim bNovoPostoDeTrabalho As Boolean = False
                ' A missing stored value is treated as False. A null compared with an incoming
                ' False is therefore not logged as a change.
                If g.NovoPostoDeTrabalhoHasValue Then bNovoPostoDeTrabalho = g.NovoPostoDeTrabalho
                If bNovoPostoDeTrabalho <> R._NovoPostoTrabalho Then
                    pServNew.SaveAlteracaoIdentificacao(PK_Pessoal, "REG. BIOGRÁFICO - NOVO POSTO TRAB.",
                                        "(" & R.AnoDescricao & ") Novo Posto : " & bNovoPostoDeTrabalho & "",
                                        "(" & R.AnoDescricao & ") Novo Posto: " & R._NovoPostoTrabalho & "", LogUtilizadorIP)
                End If
            End If

            g.HorarioFonteFinanc111 = R.Horario_FF111
            g.HorarioFonteFinanc242 = R.Horario_FF242
            g.HorarioFonteFinanc123 = R.Horario_FF123
            g.HorarioCompleto = R.Horario_Completo
            g.Fk_Avaliacao = R.FK_Avaliacao
            g.FeriasConcedidas = R.Ferias_Concedidas
            g.FeriasAcumuladas = R.Ferias_Acumuladas
            g.FeriasGozadas = R.Ferias_Gozadas
            g.FeriasFaltas = R.Ferias_Faltas
            g.MeiaJornada = R._MeiaJornada
            g.DocenteAEC = R._DocenteAEC
            g.NovoPostoDeTrabalho = R._NovoPostoTrabalho
            g.FaltasInjustifDescFerias = R._FaltasInjustDescFerias
            g.CodigoEscolaME = R._CodigoEscolaME 'S11
            g.Fk_CategoriaProfissionalRB = R._FKCategoriaProfissional
            ' After Save, g holds the row's key, including a newly assigned one for inserts. The
            ' absences are then saved against that key.
            g.Save(LogUtilizadorIP)

            ' The absence list is saved only after the parent row exists, because it needs the
            ' service-time key.
            GravaPessoalTempoServicoFalta(g.Pk_PessoalTempoServico, R.Lista_Faltas, LogUtilizadorIP)

            Return g.Pk_PessoalTempoServico
        End Function

#End Region

    End Class
End Namespace
