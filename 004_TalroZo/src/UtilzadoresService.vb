Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.IO
Imports InovarDal.DALIDENT
Imports InovarDal.MatriculaGuest
Imports SubSonic.Sugar

Imports MembershipRolesProfiles.PasswordSecurity
Imports SubSonic

Partial Public Class UtilzadoresService

    ''' <summary>
    ''' Returns False at once if an active login already exists for the email. Otherwise it creates
    ''' the login, then links every student whose contact emails match. The association step needs
    ''' IDUtilizadorLogin to resolve the email to a non-zero id, or it returns False. If no student
    ''' matches, the method returns False, but the login created on the way stays in place.
    ''' </summary>
    Public Shared Function CreateUserSelfServiceV2(email As String, passw As String, user As String, ip As String) As Boolean
        Dim userData = GetUserDataByLogin(email)
        If (userData IsNot Nothing) Then
            ' Login já criado, nada a fazer
            Return False
        End If

        Dim resultadoCriacaoLogin = CreateUser(email, passw)

        Dim alunos = UtilzadoresService.TryFindEmail(email)

        ' Returns False when nothing matches, so True only means at least one matching student was
        ' found and the association loop ran.
        If alunos.Any() = False Then
            Return False
        End If

        Return CreateUserSelfServiceV2_AssociarAlunosNovos(email, alunos, user, ip)

    End Function
    ''' <summary>
    ''' Links a login that already exists to any students matched by its email, for example after
    ''' new enrolments. The student search is repeated here rather than taken from a caller.
    ''' </summary>
    Public Shared Function CreateUserSelfServiceV2_AssociarAlunosNovos(email As String, user As String, ip As String) As Boolean
        Dim alunos = UtilzadoresService.TryFindEmail(email)

        If alunos.Any() = False Then
            Return False
        End If

        Return CreateUserSelfServiceV2_AssociarAlunosNovos(email, alunos, user, ip)
    End Function
    ''' <summary>
    ''' The shared association loop. It resolves the login id once and reads the processes already
    ''' linked to it. It then adds only the missing ones. Returns True whenever the id resolves and
    ''' the list is non-empty, even if every process was already linked and nothing new was written.
    ''' </summary>
    Private Shared Function CreateUserSelfServiceV2_AssociarAlunosNovos(email As String, alunos As List(Of DadosAcessoEncontrado), user As String, ip As String) As Boolean

        If alunos Is Nothing OrElse alunos.Any = False Then
            Return False
        End If

        ' An id of 0 means the email has no login, so nothing can be associated.
        Dim idUtilizador = IDUtilizadorLogin(email)
        If (idUtilizador = 0) Then
            Return False
        End If

        Dim processosAssociados = GetProcessosByUtilizador(idUtilizador)
        For Each aluno In alunos
            Dim processo = aluno.Processo
            ' Skips processes already linked. TryFindEmail can return the same process twice (once
            ' from the EE search and once from the student-email search), and this check also
            ' stops the second copy.
            If processosAssociados.Contains(processo) Then
                Continue For
            End If
            AssociaAcessoAoAluno(idUtilizador, aluno.Parentesco, aluno.EE, aluno.Processo, user, ip)
            ' Records the process as linked so a later duplicate in the same list is skipped
            ' without another database read.
            processosAssociados.Add(processo)
        Next
        Return True

    End Function

    ''' <summary>
    ''' Gathers, for the active school year, every student process whose stored contact email equals
    ''' the given one. Each source is searched only when the configuration enables it. TryAddToList
    ''' ignores a process already in the list, so the order of the blocks decides which match wins.
    ''' EE matches come first and keep ee=True and the parentesco mapped from the EE type, so later
    ''' mother, father or student matches for the same process are dropped.
    ''' </summary>
    Public Shared Function TryFindEmail(email As String) As List(Of DadosAcessoEncontrado)
        Dim result = New List(Of DadosAcessoEncontrado)

        Dim config = Consulta.ConfigGalmelioAlunos.GetConfig
        ' The active year comes from GetAnoLectivoActivo(1) here, while BuildUserApp passes
        ' IDEstabelecimentoDefault instead.
        Dim anoLetivo = New TalroZo.EnsinoBasico.AnoLectivoService().GetAnoLectivoActivo(1)

        If config.PermiteEE Then
            TryAddToList(result, email, GetQueryEE("Email", anoLetivo, email), ee:=True)
            ' The professional subsystem has its own database, so each enabled column is queried a
            ' second time there when TemProfissional reports it is present.
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryEEPro("Email", anoLetivo, email), ee:=True)
            End If

        End If

        If config.PermiteEEInst Then
            TryAddToList(result, email, GetQueryEE("EmailInstitucional", anoLetivo, email), ee:=True)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryEEPro("EmailInstitucional", anoLetivo, email), ee:=True)
            End If

        End If

        ' Student-email matches are collected in a separate list, so the dedupe in TryAddToList
        ' does not compare them with the EE matches already found. AddRange can therefore add a
        ' process a second time.
        Dim resultAluno = TryFindByEmailAluno(email, anoLetivo, config.PermiteAluno, config.PermiteAlunoInst)
        If resultAluno.Count > 0 Then
            result.AddRange(resultAluno)
        End If

        If config.PermiteMae Then
            ' Every match from the mother columns gets the fixed parentesco 2 and ee=False,
            ' whatever the student's recorded EE.
            TryAddToList(result, email, GetQueryIdent("EMAIL_Mae", anoLetivo, email), ee:=False, parentesco:=2)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("EMAIL_Mae", anoLetivo, email), ee:=False, parentesco:=2)
            End If

        End If
        If config.PermiteMaeInst Then
            TryAddToList(result, email, GetQueryIdent("EmailInstitucionalMae", anoLetivo, email), ee:=False, parentesco:=2)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("EmailInstitucionalMae", anoLetivo, email), ee:=False, parentesco:=2)
            End If

        End If
        If config.PermitePai Then
            ' Father-column matches use the fixed parentesco 1, again with ee=False.
            TryAddToList(result, email, GetQueryIdent("EMAIL_Pai", anoLetivo, email), ee:=False, parentesco:=1)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("EMAIL_Pai", anoLetivo, email), ee:=False, parentesco:=1)
            End If

        End If
        If config.PermitePaiInst Then
            TryAddToList(result, email, GetQueryIdent("EmailInstitucionalPai", anoLetivo, email), ee:=False, parentesco:=1)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("EmailInstitucionalPai", anoLetivo, email), ee:=False, parentesco:=1)
            End If

        End If
        Return result
    End Function
    ''' <summary>
    ''' Searches only the student's own email columns, personal and/or institutional, in the main
    ''' database and, when present, the professional one. Each match is tagged with parentesco 12
    ''' and ee=False.
    ''' </summary>
    Public Shared Function TryFindByEmailAluno(email As String, anoLetivo As Integer, permiteAluno As Boolean, permiteAlunoInst As Boolean) As List(Of DadosAcessoEncontrado)
        Dim result = New List(Of DadosAcessoEncontrado)
        If permiteAluno Then
            TryAddToList(result, email, GetQueryIdent("Email", anoLetivo, email), ee:=False, parentesco:=12)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("Email", anoLetivo, email), ee:=False, parentesco:=12)
            End If


        End If
        If permiteAlunoInst Then
            TryAddToList(result, email, GetQueryIdent("EmailInstitucional", anoLetivo, email), ee:=False, parentesco:=12)
            If SubSistema.TemProfissional(False) Then
                TryAddToList(result, email, GetQueryIdentPro("EmailInstitucional", anoLetivo, email), ee:=False, parentesco:=12)
            End If

        End If
        Return result
    End Function

    ''' <summary>
    ''' Appends one DadosAcessoEncontrado per distinct NumeroProcesso in dt. If a parentesco is
    ''' passed, it is used for every row. If not, each row's Tipo is converted through
    ''' ParentescoEE.ParaUParentesco. A missing NumeroProcesso reads as 0, so at most one such row
    ''' is kept.
    ''' </summary>
    Private Shared Sub TryAddToList(ByRef result As List(Of DadosAcessoEncontrado), email As String, dt As DataTable, ee As Boolean, Optional parentesco As Integer? = Nothing)
        ' An empty table returns before any dictionary is loaded.
        If dt.Rows.Count <= 0 Then Return

        Dim ParaEEDic As Dictionary(Of Integer, String) = Nothing
        Dim ParaAlunoDic As Dictionary(Of Integer, String) = Nothing

        For Each dr As DataRow In dt.Rows
            Dim processo As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dr, "NumeroProcesso", 0)
            ' A linear scan over the whole list for each row: a process already present, from this
            ' table or an earlier call, is not added again.
            If result.Any(Function(x) x.Processo = processo) Then
                Continue For
            End If
            Dim parentescoAPlicar As Integer
            If parentesco.HasValue Then
                parentescoAPlicar = parentesco.Value
            Else
                ' The two parentesco dictionaries are loaded lazily, once per call and only when a
                ' row actually needs mapping. Calls with a fixed parentesco never touch them.
                If ParaEEDic Is Nothing Then
                    ParaEEDic = GLOBAL_.ParentescoEE.Dicionario
                    ParaAlunoDic = DaParentescos()
                End If
                parentescoAPlicar = GLOBAL_.ParentescoEE.ParaUParentesco(MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Tipo", 0), ParaEEDic, ParaAlunoDic)
            End If
            result.Add(New DadosAcessoEncontrado With {.Processo = processo, .EE = ee, .Email = email, .Parentesco = parentescoAPlicar})
        Next
    End Sub

    ''' <summary>
    ''' Finds enrolments in the given year whose EE record has the email in the named column, and
    ''' returns the process number and the EE Tipo. The column name is inserted into the SQL text,
    ''' while the year and email travel as parameters. Callers pass only fixed column literals.
    ''' </summary>
    Private Shared Function GetQueryEE(nomeColunaEmail As String, anoLetivoAtivo As Integer, email As String) As System.Data.DataTable
        Dim Alunobd As String = MilaLia.Core.SQL.GetBdName(MilaLia.Core.Shared.BdItem.I_IdentAluno)
        Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.Bd.Galmelio, "select NumeroProcesso, d.Tipo from m_turma join m_matricula m on pk_turma = fk_turma " &
            String.Format("join {0}.dbo.D_EncarregadoEducacao d on m.FK_EncarregadoEducacao = PK_EncarregadoEducacao ", Alunobd) &
             String.Format("join {0}.dbo.I_IdentAluno I on m.Fk_Aluno = I.Pk_IdentAluno ", Alunobd) &
            String.Format("where AnoLectivo = @anoLetivoAtivo and LOWER(d.{0}) = @email", nomeColunaEmail),
            MilaLia.Core.SQL.Parameter("anoLetivoAtivo", anoLetivoAtivo),
            {MilaLia.Core.SQL.Parameter("email", email.ToLower().Trim)})
    End Function

    ''' <summary>
    ''' The professional-database version of GetQueryEE. It reaches the class through curricular
    ''' offer, turn and enrolment line, and reads the EE link through the EncarregadoEducacao
    ''' column.
    ''' </summary>
    Private Shared Function GetQueryEEPro(nomeColunaEmail As String, anoLetivoAtivo As Integer, email As String) As System.Data.DataTable
        Dim Alunobd As String = MilaLia.Core.SQL.GetBdName(MilaLia.Core.Shared.BdItem.I_IdentAluno)
        Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.Bd.Pro,
                                     "select NumeroProcesso, Tipo " &
                                     "from m_turma " &
                                     "join m_ofertacurricular on pk_turma = fk_turma  " &
                                     "join m_ofertaturno on pk_ofertacurricular = fk_ofertacurricular  " &
                                     "join m_linhamatricula on pk_ofertaturno = fk_ofertaturno " &
                                     "join m_matricula on fk_matricula = pk_matricula " &
                                     "join d_encarregadoeducacao d on EncarregadoEducacao = PK_EncarregadoEducacao " &
                                    String.Format("join {0}.dbo.I_IdentAluno on FK_Aluno = PK_IdentAluno ", Alunobd) &
                                     String.Format("where AnoLectivo = @anoLetivoAtivo and LOWER(d.{0}) = @email", nomeColunaEmail),
            MilaLia.Core.SQL.Parameter("anoLetivoAtivo", anoLetivoAtivo), {MilaLia.Core.SQL.Parameter("email", email.ToLower().Trim)})
    End Function
    ''' <summary>
    ''' Same matching as GetQueryEE, but against email columns stored on the student identity row,
    ''' such as the student's, mother's or father's. It returns only NumeroProcesso, so callers must
    ''' supply the parentesco.
    ''' </summary>
    Private Shared Function GetQueryIdent(nomeColunaEmail As String, anoLetivoAtivo As Integer, email As String) As System.Data.DataTable
        Dim Alunobd As String = MilaLia.Core.SQL.GetBdName(MilaLia.Core.Shared.BdItem.I_IdentAluno)
        Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.Bd.Galmelio, "select NumeroProcesso from m_turma join m_matricula m on pk_turma = fk_turma " &
             String.Format("join {0}.dbo.I_IdentAluno I on m.Fk_Aluno = I.Pk_IdentAluno ", Alunobd) &
            String.Format("where AnoLectivo = @anoLetivoAtivo And LOWER(i.{0}) = @email", nomeColunaEmail),
            MilaLia.Core.SQL.Parameter("anoLetivoAtivo", anoLetivoAtivo),
            {MilaLia.Core.SQL.Parameter("email", email.ToLower().Trim)})
    End Function
    ''' <summary>
    ''' The professional-database version of GetQueryIdent, using the same offer, turn and line join
    ''' chain as GetQueryEEPro.
    ''' </summary>
    Private Shared Function GetQueryIdentPro(nomeColunaEmail As String, anoLetivoAtivo As Integer, email As String) As System.Data.DataTable
        Dim Alunobd As String = MilaLia.Core.SQL.GetBdName(MilaLia.Core.Shared.BdItem.I_IdentAluno)
        Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.Bd.Pro,
                                     "select NumeroProcesso from m_turma " &
                                     "join m_ofertacurricular on pk_turma = fk_turma " &
                                     "join m_ofertaturno on pk_ofertacurricular = fk_ofertacurricular " &
                                     "join m_linhamatricula on pk_ofertaturno = fk_ofertaturno " &
                                     "join m_matricula on fk_matricula = pk_matricula " &
                                     String.Format("join {0}.dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno ", Alunobd) &
            String.Format("where AnoLectivo = @anoLetivoAtivo And LOWER(i.{0}) = @email", nomeColunaEmail),
            MilaLia.Core.SQL.Parameter("anoLetivoAtivo", anoLetivoAtivo), {MilaLia.Core.SQL.Parameter("email", email.ToLower().Trim)})
    End Function

    ''' <summary>
    ''' Tenta associar os processo do login do email pelos campos
    ''' </summary>
    ''' <param name="email"></param>
    ''' <returns></returns>
    Public Shared Function RefreshAssociacaoLoginAoAluno(email As String, user As String, ip As String) As List(Of UserData)
        ' TryFindEmail always builds a new list, so the empty-list path is the one that normally
        ' happens when nothing matches.
        Dim alunos = TryFindEmail(email)
        If (alunos Is Nothing) Then
            Return New List(Of UserData)
        End If

        ' Each match goes through the public overload, which resolves the login id and re-reads
        ' the linked students once per item. This costs two lookups per process but skips
        ' processes already linked.
        For Each processo In alunos
            AssociaAcessoAoAluno(email, processo.Parentesco, processo.EE, processo.Processo, user, ip)
        Next
        ' The returned permissions are rebuilt from the database, so they list only relations that
        ' allow consultation, not everything just associated.
        Dim userApp = GetUserDataByLogin(email)
        If (userApp Is Nothing) Then
            Return New List(Of UserData)
        End If
        Return userApp.PermissoesAlunos
    End Function

    ''' <summary>
    ''' Links the login of the given email to one student process, unless the login does not exist
    ''' or the process is already in its linked list. The variable processoNumerico only copies the
    ''' parameter for use inside the lambda.
    ''' </summary>
    Public Shared Sub AssociaAcessoAoAluno(email As String, parentesco As Integer, isEE As Boolean, processo As Integer, user As String, ip As String)
        Dim processoNumerico = processo
        Dim idUtilizador = IDUtilizadorLogin(email)
        If (idUtilizador = 0) Then
            Return
        End If
        Dim alunosAssociados = DaAlunoDoLoginCompleto(email)
        If alunosAssociados.Any(Function(x) x.Processo = processoNumerico) Then
            Return
        End If
        AssociaAcessoAoAluno(idUtilizador, parentesco, isEE, processoNumerico, user, ip)
    End Sub


    ''' <summary>
    ''' Builds the relation flags and hands them to AssociaUtilizadorAluno. Consultation through
    ''' both channels is always granted. Messages, absence justification, billing and the
    ''' GalmelioSigeApp flag follow isEE. RecebeInfoEE and the MesmaInfoEE pair are always False.
    ''' </summary>
    Private Shared Sub AssociaAcessoAoAluno(idUser As Integer, parentesco As Integer, isEE As Boolean, processo As Integer, user As String, ip As String)
        If (idUser = 0) Then
            Return
        End If
        Dim alunoResut = New UtilizadorExterno With {
                .ID = idUser,
                .IDParentesco = parentesco,
                .RecebeInfoEE = False,
                .PodeConsultarConsulta = True,
                .PodeConsultarApp = True,
                .RecebeMenssagensConsulta = isEE,
                .RecebeMenssagensApp = isEE,
                .PodeJustificarFaltasConsulta = isEE,
                .PodeJustificarFaltasApp = isEE,
                .MesmaInfoEEConsulta = False,
                .MesmaInfoEEApp = False,
                .FaturacaoConsulta = isEE,
                .FaturacaoApp = isEE,
                .GalmelioSigeApp = isEE
                 }
        AssociaUtilizadorAluno(alunoResut, processo, user, ip)
    End Sub

    ''' <summary>
    ''' The key and salt both come from the same fixed string: the salt is the ASCII text of that
    ''' string's GetHashCode. Encrypt and DecryptPassword produce matching keys only while that hash
    ''' code stays the same between runs.
    ''' </summary>
    Friend Shared Function GetSecretKey() As Rfc2898DeriveBytes
        Dim thisKey = "YOUR_ENCRYPTION_KEY"
        Dim salt = System.Text.Encoding.ASCII.GetBytes(thisKey.GetHashCode().ToString())
        Return New Rfc2898DeriveBytes(thisKey, salt)
    End Function

    Friend Shared Function Encrypt(ByVal inputText As String) As String
        Using Deriver = GetSecretKey()
            Using algor As RijndaelManaged = New RijndaelManaged()
                ' The 32-byte key and the 16-byte IV come from consecutive GetBytes calls on one
                ' deriver. DecryptPassword must draw them in the same order, key first and then
                ' IV.
                Using encryptor As ICryptoTransform = algor.CreateEncryptor(Deriver.GetBytes(32), Deriver.GetBytes(16))
                    Using ms As IO.MemoryStream = New IO.MemoryStream()
                        Using cs As CryptoStream = New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
                            ' The text is encoded as UTF-16 (Encoding.Unicode), so DecryptPassword
                            ' must decode with the same encoding.
                            Dim buffer As Byte() = System.Text.Encoding.Unicode.GetBytes(inputText)
                            cs.Write(buffer, 0, buffer.Length)
                            ' FlushFinalBlock writes the final padded block. It must run before
                            ' ms.ToArray, or the ciphertext is incomplete.
                            cs.FlushFinalBlock()
                            Dim cipherTextBuffer As Byte() = ms.ToArray
                            ms.Close()
                            cs.Close()
                            Return Convert.ToBase64String(cipherTextBuffer)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Reverses Encrypt. The input must be valid Base64 produced with the same derived key and IV.
    ''' Otherwise FromBase64String or the padding check throws, which MigrarPasswords catches and
    ''' ValidateUser does not.
    ''' </summary>
    Friend Shared Function DecryptPassword(ByVal inputText As String) As String
        Dim cipherTextBuffer As Byte() = Convert.FromBase64String(inputText)
        Using Deriver = GetSecretKey()
            Using algor As RijndaelManaged = New RijndaelManaged()
                Using decryptor As ICryptoTransform = algor.CreateDecryptor(Deriver.GetBytes(32), Deriver.GetBytes(16))
                    Using ms As IO.MemoryStream = New IO.MemoryStream(cipherTextBuffer)
                        Using cs As CryptoStream = New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                            ' In VB the array bound is the upper index, so the buffer is one byte
                            ' longer than the ciphertext. The plaintext is never longer than the
                            ' ciphertext, so it fits.
                            Dim textBuffer(cipherTextBuffer.Length) As Byte
                            Dim bytesread As Integer = cs.Read(textBuffer, 0, textBuffer.Length)
                            ms.Close()
                            cs.Close()
                            ' Only the bytes actually read are decoded, so padding and the extra
                            ' buffer byte are left out.
                            Return System.Text.Encoding.Unicode.GetString(textBuffer, 0, bytesread)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Converts at most 15 external users per call from the reversible Password column to a salted
    ''' hash. Each converted row gets SaltedHash set and Password cleared in one UPDATE. A row whose
    ''' password fails to decrypt keeps both columns unchanged, so it matches the selection again on
    ''' the next call.
    ''' </summary>
    Public Shared Sub MigrarPasswords()
        Dim sql As String = "Select top 15 PK_UtilizadorExterno, Password " &
                            "FROM U_UtilizadorExterno " &
                            "Where isnull(Password, '') <> '' and isnull(SaltedHash, '') = ''"
        Dim dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.I_IdentAluno, sql, MilaLia.Core.SQL.EmptyParam)
        If dt.Rows.Count = 0 Then
            Return
        End If
        For Each dr As DataRow In dt.Rows
            Dim idUtilizador As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dr, "PK_UtilizadorExterno", 0)
            Dim passEncryptada As String = MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Password")
            Dim passClear As String = ""
            Try
                passClear = DecryptPassword(passEncryptada)
            Catch ex As Exception
                Continue For
            End Try
            ' The hash is made from the recovered clear password, so the user can keep logging in
            ' with the same password, now checked by PasswordStorage.VerifyPassword.
            Dim novaPass = PasswordStorage.CreateHash(passClear)
            Dim novoSql As String = "UPDATE U_UtilizadorExterno SET SaltedHash = @hashed, Password = '' where PK_UtilizadorExterno = @pkUtilizador "
            MilaLia.Core.SQL.X(
                MilaLia.Core.Shared.BdItem.I_IdentAluno,
                novoSql,
                MilaLia.Core.SQL.Parameter("@hashed", novaPass),
                {MilaLia.Core.SQL.Parameter("@pkUtilizador", idUtilizador)})
        Next

    End Sub

    ''' <summary>
    ''' Accepts a password against the salted hash first, then against the reversible legacy
    ''' Password. A legacy match is upgraded on the spot: the hash is stored and Password is
    ''' cleared. Only the first active row with this login is checked.
    ''' </summary>
    Private Shared Function ValidateUser(login As String, password As String) As UserValidationResult
        'IMPORTANTE: a password no utilizador externo pode estar em formato antigo

        Dim dt = GalmelioDal.DALIDENT.DB.Select(New String() {
            GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno,
            GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Password,
            GalmelioDal.DALIDENT.UtilizadorExterno.Columns.SaltedHash}).
                From(GalmelioDal.DALIDENT.UtilizadorExterno.Schema).
                Where(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Ativo).IsNotEqualTo(0).
                And(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Login).IsEqualTo(login).
                ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then
            Return UserValidationResult.NotValid
        End If

        Dim dr = dt.Rows(0)
        Dim userId As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Pk_UtilizadorExterno", 0)
        If (userId = 0) Then
            Return UserValidationResult.NotValid
        End If

        ' Missing columns or DB nulls read as empty strings, so both checks below handle absent
        ' values.
        Dim newSaltedHash As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "SaltedHash", "")

        Dim passwordAcess As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "Password", "")

        ' A wrong password against an existing hash does not return here. The code still tries the
        ' legacy column, which after migration is empty and leads to NotValid.
        If Not String.IsNullOrEmpty(newSaltedHash) Then
            If PasswordStorage.VerifyPassword(password, newSaltedHash) Then
                Return UserValidationResult.Valid(userId)
            End If
        End If

        ' Se não tem password, não sabe qual é
        If (String.IsNullOrWhiteSpace(passwordAcess)) Then
            Return UserValidationResult.NotValid
        End If

        ' This call can throw on a malformed legacy value. Nothing here catches it, so the
        ' exception reaches the caller.
        Dim newPassClear As String = DecryptPassword(passwordAcess)


        ' A password ja encriptada não corresponde
        If (Not newPassClear = password) Then
            Return UserValidationResult.NotValid
        End If


        ' Guardar a password na nova forma
        Dim newHash = PasswordStorage.CreateHash(password)
        Dim dbU As New GalmelioDal.DALIDENT.UtilizadorExterno(userId)
        dbU.SaltedHash = newHash
        dbU.Password = String.Empty
        dbU.Save()
        Return UserValidationResult.Valid(userId)
    End Function

    Public Shared Function LoginIn(login As String, password As String) As MensagensExternalAuth
        Dim vResult = ValidateUser(login, password)
        ' Reduces the validation result to one of two messages, so the caller cannot tell a wrong
        ' password from an unknown or inactive login.
        Return If(vResult.IsValid,
                  MensagensExternalAuth.LoginEfetuadoComSucesso,
                  MensagensExternalAuth.CredenciaisIncorretas)
    End Function

    Public Shared Function CreateUser(login As String, password As String) As MensagensExternalAuth

        ' Whatever LoginEmUso reports as taken blocks creation before anything is hashed or saved.
        If (LoginEmUso(login)) Then
            Return MensagensExternalAuth.LoginJaInesistente
        End If

        Dim pwdHash = GetHashedPassword(password)
        Dim newUser As New GalmelioDal.DALIDENT.UtilizadorExterno()

        newUser.Login = login
        newUser.SaltedHash = pwdHash
        newUser.Ativo = True

        ' A new entity with fields set is normally dirty, so the save runs. The method returns the
        ' success message either way.
        If newUser.IsDirty = True Then
            newUser.Save()
        End If
        Return MensagensExternalAuth.LoginCriadoComSucesso
    End Function

    ''' <summary>
    '''  Será usado para os logins depois de validar a password dos logins 
    ''' </summary>
    ''' <param name="login"></param>
    ''' <param name="password"></param>
    ''' <returns></returns>
    Public Shared Function GetUserData(login As String, password As String) As UserApp

        ' Returns Nothing for any failed validation. A successful legacy-password login also
        ' upgrades the stored hash as a side effect.
        Dim vResult = ValidateUser(login, password)
        If Not vResult.IsValid Then
            Return Nothing
        End If
        Return BuildUserApp(vResult.IdUser, login)
    End Function

    ''' <summary>
    ''' Será usado nos tokens
    ''' </summary>
    ''' <param name="login"></param>
    ''' <returns></returns>
    Public Shared Function GetUserDataByLogin(login As String) As UserApp
        ' Only active logins count. The login is compared with IsEqualTo, so case handling follows
        ' the database collation.
        Dim dt = GalmelioDal.DALIDENT.DB.Select(New String() {
            GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno}).
            From(GalmelioDal.DALIDENT.UtilizadorExterno.Schema).
            Where(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Ativo).IsNotEqualTo(0).
            And(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Login).IsEqualTo(login).
            ExecuteDataSet.Tables(0)

        If (dt.Rows.Count = 0) Then
            Return Nothing
        End If
        ' Takes the first cell of the first row. If several active rows share the login, the first
        ' one returned is used.
        Dim userId As Integer = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(dt, 0)
        Return BuildUserApp(userId, login)
    End Function


    ''' <summary>
    ''' Será usado nos tokens
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    Public Shared Function GetUserDataById(userId As Integer) As UserApp

        ' Returns Nothing when the id is unknown, inactive or has a blank login.
        Dim loginUser = GalmelioDal.DALIDENT.DB.Select(New String() {GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Login}).
        From(GalmelioDal.DALIDENT.UtilizadorExterno.Schema).
        Where(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Ativo).IsNotEqualTo(0).
        And(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno).IsEqualTo(userId).ExecuteScalar(Of String)
        If (String.IsNullOrWhiteSpace(loginUser)) Then
            Return Nothing
        End If
        Return BuildUserApp(userId, loginUser)

    End Function

    ''' <summary>
    ''' Turns the login's student relations into UserData entries. Relations without consultation
    ''' rights are left out. For each kept relation, the student id is looked up from the process
    ''' number, the parentesco id becomes its label (empty when not in DaParentescos), and IsEE is
    ''' worked out for the active school year.
    ''' </summary>
    Private Shared Function BuildUserApp(userId As Integer, login As String) As UserApp

        Dim result = New GalmelioDal.DALIDENT.RelacaoUtilizadorExternoAlunoCollection().Where(GalmelioDal.DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno, userId).Load()

        Dim appUser = New UserApp With
         {
              .UserId = userId,
              .UserLogin = login
         }
        Dim currentAnoLetivo = (New TalroZo.EnsinoBasico.AnoLectivoService).GetAnoLectivoActivo(MilaLia.Core.Shared.Estabelecimento.IDEstabelecimentoDefault)
        Dim parentescosDic = DaParentescos()
        For Each parentesco In result
            If (parentesco.PodeConsultarConsulta = False) Then
                ' Se não pode consultar nem me incluo nas permissões
                Continue For
            End If

            Dim permissao As New UserData With
            {
                    .idAluno = New IdentAluno(IdentAluno.Columns.NumeroProcesso, parentesco.Processo).Pk_IdentAluno,
                      .podeJustificarFaltas = parentesco.JustificaFaltasConsulta,
                      .podeReceberMensagens = parentesco.RecebeMensagensConsulta,
                      .temMesmaInfoEE = parentesco.MesmaInfoEEConsulta,
                      .Parentesco = MilaLia.Core.Extensions.Collections.Dictionaries.Try(parentescosDic, parentesco.Fk_Parentesco, ""),
                      .temAcessoFaturacao = parentesco.FaturacaoDisponivelConsulta
                  }
            permissao.IsEE = IsEE(login, permissao.idAluno, currentAnoLetivo)

            appUser.PermissoesAlunos.Add(permissao)

        Next
        Return appUser
    End Function

    ''' <summary>
    ''' Returns the permissions of one login for one student, or Nothing when there is no relation,
    ''' it does not allow consultation, or the student id does not match. The values are read from
    ''' the same Consulta-channel columns that BuildUserApp uses. Unlike GetUserDataByLogin, it does
    ''' not check whether the login is active.
    ''' </summary>
    Public Shared Function GetUserDataAluno(idUserAcesso As Integer, idAluno As Integer) As UserData

        Dim dt = GalmelioDal.DALIDENT.DB.Select(New String() {
            IdentAluno.Columns.Pk_IdentAluno,
            RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta,
            RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta,
            RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta,
            RelacaoUtilizadorExternoAluno.Columns.Fk_Parentesco,
            RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta,
            GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Login}).
                From(RelacaoUtilizadorExternoAluno.Schema).
                InnerJoin(GalmelioDal.DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).
                InnerJoin(IdentAluno.NumeroProcessoColumn, RelacaoUtilizadorExternoAluno.ProcessoColumn).
                        Where(GalmelioDal.DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno).IsEqualTo(idUserAcesso).
                        And(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(idAluno).
                        And(RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta).IsEqualTo(1).
                        ExecuteDataSet.Tables(0)

        If (dt.Rows.Count = 0) Then
            Return Nothing
        End If
        Dim dr = dt.Rows(0)

        ' Uses GetAnoLectivoActivo(1), the same argument as TryFindEmail but not BuildUserApp, so
        ' IsEE here can be judged for a different establishment's year.
        Dim currentAnoLetivo = (New TalroZo.EnsinoBasico.AnoLectivoService).GetAnoLectivoActivo(1)
        Dim parentescosDic = DaParentescos()
        Dim permissao = New UserData With
         {
              .idAluno = MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Pk_IdentAluno", 0),
              .podeJustificarFaltas = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(dr, "JustificaFaltasConsulta", False),
              .podeReceberMensagens = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(dr, "RecebeMensagensConsulta", False),
              .temMesmaInfoEE = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(dr, "MesmaInfoEEConsulta", False),
              .Parentesco = MilaLia.Core.Extensions.Collections.Dictionaries.Try(parentescosDic, MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Fk_Parentesco", 0), ""),
              .temAcessoFaturacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(dr, "FaturacaoDisponivelConsulta", False)
          }
        ' The login comes from the joined external-user row. The lookup "login" still finds column
        ' Login because DataTable column names are matched without regard to case.
        permissao.IsEE = IsEE(MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "login", ""), permissao.idAluno, currentAnoLetivo)

        Return permissao
    End Function

    Private Shared Function GetHashedPassword(ByVal Password As String) As String
        Return PasswordStorage.CreateHash(Password)
    End Function

    ''' <summary>
    ''' Usado no change password 
    ''' </summary>
    ''' <param name="login"></param>
    ''' <param name="currentPassword">password actual, para validar 
    ''' </param>
    ''' <param name="newPassword">new password a guardar </param>
    Public Shared Function TryChangePassword(login As String, currentPassword As String, newPassword As String) As ValidationResult
        ' Checks the current password first. A legacy password is migrated here even if the new
        ' password is later rejected.
        Dim vResult = ValidateUser(login, currentPassword)
        If Not vResult.IsValid Then
            Return ValidationResult.NotValidResult("Não autorizado.")
        End If

        ' Blank passwords are rejected before the password policy runs, so the policy is never
        ' called with whitespace.
        If String.IsNullOrWhiteSpace(newPassword) Then
            Return ValidationResult.NotValidResult("A nova password não pode estar vazia.")
        End If
        ' The policy errors are joined into one message for the caller.
        Dim validaPwResult = PasswordService.ValidatePassword(newPassword)
        If (Not validaPwResult.IsValid()) Then
            Return ValidationResult.NotValidResult(validaPwResult.GetErrorsToString())
        End If

        Dim newHash = GetHashedPassword(newPassword)
        ' Loads the user by the id proven above and sets the new hash. Password is cleared so the
        ' legacy path in ValidateUser cannot accept the old value.
        Dim dbU As New GalmelioDal.DALIDENT.UtilizadorExterno(vResult.IdUser) With {.Login = login, .Password = String.Empty, .SaltedHash = newHash}
        If (dbU.IsDirty) Then
            dbU.Save()
        End If


        Return ValidationResult.ValidResult
    End Function

End Class
