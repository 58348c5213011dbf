' Provides checks and updates for teaching staff (Professor records) on top of the inherited
' data-access service. It covers duplicate checks on identity and taxpayer numbers that leave out
' the record being edited, activation and deactivation through the Apagado flag, and the
' LigacaoUtilizadorProfessor link table that ties membership accounts to professors. Most lookups
' return a Boolean, a key or a list of names, and give False, 0 or an empty list on zero or blank
' input. UpsertUser resolves the professor and any existing account from the NIF, so the professor
' must already be saved with that NIF. GetDocentesQueLecionam reads timetables from the
' basic-education store and, when the professional subsystem exists, from the professional store
' as well.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports System.Web.Security
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
''' <summary>
''' Extends the inherited DocenteService. It declares no fields, so each method works only from its
''' arguments and the database.
''' </summary>
Public Class DocenteService
    Inherits BriteRix.DAL.DocenteService

#Region "Assign a PK Professor to a Utilizador"

#End Region

    ''' <summary>
    ''' True when the ASP.NET membership provider already has this login name, whether or not that
    ''' account is linked to a professor.
    ''' </summary>
    Public Function VerificaSeLoginExistente(login As String) As Boolean
        Return Not Membership.GetUser(login) Is Nothing
    End Function

    ''' <summary>
    ''' Returns whether a professor other than pkProfessor holds this identity number. A blank or
    ''' "0" number counts as not informed, and pkProfessor 0 also returns False, so the check only
    ''' runs for a record that has a key.
    ''' </summary>
    Public Function VerificaSeBIExistente(bi As String, pkProfessor As Integer) As Boolean
        If bi = "0" OrElse bi = "" Then Return False
        If pkProfessor = 0 Then Return False
        'vai verificar se existe esse bi para outro professor
        Return DB.Select(Professor.Columns.Pk_Professor).From(Professor.Schema).Where(Professor.Columns.Pk_Professor).IsNotEqualTo(pkProfessor).And(Professor.Columns.NumID).IsEqualTo(bi).ExecuteDataSet().Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Same match as VerificaSeBIExistente, but returns the distinct names of the other holders,
    ''' sorted by name, so the caller can show who clashes. pkProfessor 0 is not short-circuited
    ''' here, so every professor with the number is listed.
    ''' </summary>
    Public Function VerificaQuemTemMesmoBI(bi As String, pkProfessor As Integer) As List(Of String)


        If bi = "0" OrElse bi = "" Then Return New List(Of String)()
        'vai verificar se existe esse bi para outro professor

        Using dtTemBI = DB.Select(Professor.Columns.Nome & " Nome").From(Professor.Schema).Where(Professor.Columns.Pk_Professor).IsNotEqualTo(pkProfessor).And(Professor.Columns.NumID).IsEqualTo(bi).OrderAsc(Professor.Columns.Nome).ExecuteDataSet().Tables(0)

            ' The selected column is aliased to Nome, which is the name this lookup reads.
            Return dtTemBI.Distinct(Of String)("Nome")


        End Using

    End Function


    ''' <summary>
    ''' Variant keyed on the staff record: true when a professor whose Fk_Pessoal differs from
    ''' pkPessoal has this identity number. Unlike the checks above, blank or "0" values are not
    ''' filtered out here.
    ''' </summary>
    Public Function VerificaSeBiProfExiste(pkPessoal As Integer, bi As String) As Boolean
        Dim dt As DataTable
        dt = DB.Select(Professor.Columns.Pk_Professor).From(Professor.Schema).Where(Professor.Columns.NumID).IsEqualTo(bi).And(Professor.Columns.Fk_Pessoal).IsNotEqualTo(pkPessoal).ExecuteDataSet().Tables(0)
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' True when a professor other than idProfessor has this taxpayer number. A value of 0 means
    ''' not informed and returns False.
    ''' </summary>
    Public Function VerificaNumeroContribuinteDocente(contribuinte As Integer, idProfessor As Integer) As Boolean
        If contribuinte = 0 Then Return False
        Return DB.Select(Professor.Columns.Pk_Professor).From(Professor.Schema).Where(Professor.Columns.Pk_Professor).IsNotEqualTo(idProfessor).And(Professor.Columns.NumeroContribuinte).IsEqualTo(contribuinte).ExecuteDataSet().Tables(0).Rows.Count > 0
    End Function

    Public Function VerificaQuemTemMesmoNumeroContribuinteDocenteIgnorandoNIFDaEscola(contribuinte As Integer, idProfessor As Integer) As List(Of String)
        'vê se o contribuinte é o da escola - então o profissional pode introduzir o nif para já

        Dim esc As New Escola(1)
        ' The comparison is between strings, so 501234567 matches only when Nif holds exactly
        ' "501234567", with no spaces or leading zeros. The school's NIF is taken from the Escola
        ' record loaded with key 1.
        If CStr(contribuinte) = esc.Nif Then Return New List(Of String)

        Return VerificaQuemTemMesmoNumeroContribuinteDocente(contribuinte, idProfessor)

    End Function

    ''' <summary>
    ''' Name-list counterpart of VerificaNumeroContribuinteDocente: it returns the distinct names,
    ''' sorted ascending, of other professors with this number, and an empty list for 0.
    ''' </summary>
    Public Function VerificaQuemTemMesmoNumeroContribuinteDocente(contribuinte As Integer, idProfessor As Integer) As List(Of String)
        If contribuinte = 0 Then Return New List(Of String)


        Using dtTemNIF = DB.Select(Professor.Columns.Nome & " Nome").From(Professor.Schema).Where(Professor.Columns.Pk_Professor).IsNotEqualTo(idProfessor).And(Professor.Columns.NumeroContribuinte).IsEqualTo(contribuinte).OrderAsc(Professor.Columns.Nome).ExecuteDataSet().Tables(0)

            Return dtTemNIF.Distinct(Of String)("Nome")

        End Using

    End Function

    ''' <summary>
    ''' Overload that leaves out the process-number criterion by passing 0.
    ''' </summary>
    Public Function VerificaProfessorNaoEstaActivo(contribuinte As Integer, bi As String) As Integer
        Return VerificaProfessorNaoEstaActivo(contribuinte, 0, bi)
    End Function

    ''' <summary>
    ''' Looks for a deactivated professor (Apagado not 0) that matches every informed criterion and
    ''' returns its key, or 0 when none matches. All deactivated rows are loaded first and then
    ''' filtered in memory with a DataTable.Select expression that joins the informed criteria with
    ''' AND.
    ''' </summary>
    Public Function VerificaProfessorNaoEstaActivo(contribuinte As Integer, processo As Integer, bi As String) As Integer
        Using dt As DataTable = DB.Select().From(Professor.Schema).Where(Professor.Columns.Apagado).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
            Dim conds As New List(Of String)


            If Not contribuinte = 0 Then
                ' ISNULL maps a missing taxpayer number to '0', so a null column can never equal a
                ' real, non-zero contribuinte.
                conds.Add("ISNULL(" & Professor.Columns.NumeroContribuinte & ", '0') = '" & contribuinte & "'")
            End If

            If processo <> 0 Then
                conds.Add("ISNULL(" & Professor.Columns.Fk_Pessoal & ", 0) = " & processo)
            End If

            ' Single quotes in bi are doubled so the value stays inside the expression's string
            ' literal; for example, O'1 becomes 'O''1'.
            If Not bi = "0" AndAlso Not bi = "" Then conds.Add("ISNULL(" & Professor.Columns.NumID & ", '') = '" & bi.Replace("'", "''") & "'")

            ' With no criterion informed the method returns 0, because an empty filter expression
            ' would match every deactivated row.
            If conds.Count = 0 Then Return 0

            Dim rows As DataRow() = dt.Select(String.Join(" AND ", conds))
            If rows.Length = 0 Then Return 0

            ' When several rows match, the first one in load order is used.
            Return rows(0).Try(Professor.Columns.Pk_Professor, 0)

        End Using
    End Function

    ''' <summary>
    ''' Soft delete: sets Apagado instead of removing the row, which keeps the professor findable by
    ''' VerificaProfessorNaoEstaActivo. A key that loads no record is ignored.
    ''' </summary>
    Public Sub DesactivarDocente(ByVal pkProfessor As Integer, UtilizadorLOG As String)
        Dim doc As New Professor(pkProfessor)
        If doc.IsNew Then Exit Sub
        doc.Apagado = True
        doc.Save(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Clears Apagado and saves only when the key loads an existing record, but builds the returned
    ''' DTO in every case. For an unknown key the DTO carries the fields of the unloaded record.
    ''' </summary>
    Public Function ActivarDocente(ByVal pkProfessor As Integer, UtilizadorLOG As String) As BriteRix.DALDTOs.DTOProfessores
        Dim doc As New Professor(pkProfessor)
        doc.Apagado = False
        If Not doc.IsNew Then
            doc.Save(UtilizadorLOG)
        End If

        Dim nProcesso As Integer = 0

        ' NumeroDeProcesso may have no value; in that case the DTO receives 0.
        If doc.NumeroDeProcessoHasValue Then
            nProcesso = doc.NumeroDeProcesso
        End If

        Return New BriteRix.DALDTOs.DTOProfessores(doc.Nome, doc.NomeReduzido, doc.NumeroContribuinte, doc.Email, doc.Fk_Escola, doc.Pk_Professor, doc.Telefone, doc.NumID, doc.Apagado, doc.Fk_Pessoal, doc.ProfessorExternoEscola, nProcesso, "")
    End Function




    Public Sub ApagaLigacaoUtilizadorProfessorAMais()
        ' The statement deletes link rows whose Fk_Professor no longer exists in the Professor
        ' table, that is, links left behind by removed professors.
        Dim sqldelete As String = "DELETE FROM " & Tables.LigacaoUtilizadorProfessor & " WHERE " & LigacaoUtilizadorProfessor.Columns.Fk_Professor & " NOT IN ( SELECT " & Professor.Columns.Pk_Professor & " FROM " & Tables.Professor & ")"
        Dim c As New GLOBAL_.UtilService
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sqldelete, SQL.EmptyParam)
    End Sub

    ''' <summary>
    ''' Same cleanup done through the query builder: it reads every professor key, selects the link
    ''' rows whose Fk_Professor is not among them and deletes each one by its primary key.
    ''' </summary>
    Public Sub ApagaLigacaoUtilizadorProfessorAMais_BySubsonic()
        'Select DE TODOS OS PROFESSORES
        Dim ProfessoresVivos As New List(Of Integer)
        Using dt = DB.Select(Professor.Pk_ProfessorColumn.QualifiedName).From(Tables.Professor).ExecuteDataSet.Tables(0)
            ProfessoresVivos = CType(dt.Distinct("Pk_Professor"), IEnumerable(Of Integer)).ToList()
        End Using
        ' With no professors at all the method stops and removes nothing, whereas the statement in
        ' ApagaLigacaoUtilizadorProfessorAMais would then delete every link.
        If ProfessoresVivos.Count = 0 Then
            Return
        End If
        'A SELECT já selecionou todos os professores que se querem manter na tabela
        Using dtLigacoes = DB.Select(LigacaoUtilizadorProfessor.Pk_LigacaoUtilizadorProfessorColumn.QualifiedName).From(Tables.LigacaoUtilizadorProfessor).Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor).NotIn(ProfessoresVivos).ExecuteDataSet.Tables(0)

            For Each row As DataRow In dtLigacoes.Rows
                LigacaoUtilizadorProfessor.Delete(row.Try("Pk_LigacaoUtilizadorProfessor", 0))
            Next
        End Using

    End Sub

    ''' <summary>
    ''' A user qualifies only when a link row exists for it and the linked key loads an existing
    ''' Professor. A link that points to a missing professor returns False.
    ''' </summary>
    Public Function VerificaSeUtilizadorPodeSerDocente(pkUtilizador As Integer) As Boolean

        Dim lp As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, pkUtilizador)
        Dim prof As New Professor(lp.Fk_Professor)
        Return Not lp.IsNew AndAlso Not prof.IsNew
    End Function

    ''' <summary>
    ''' Resolves the username to its provider key and delegates to the overload. An unknown user, or
    ''' one with no key, returns False. CInt expects the key to be numeric.
    ''' </summary>
    Public Function VerificaSeUtilizadorPodeSerDocente(username As String) As Boolean
        Dim u As MembershipUser = InovarMembership.GetUser(username)
        If u Is Nothing Then Return False
        If u.ProviderUserKey Is Nothing Then Return False
        Return VerificaSeUtilizadorPodeSerDocente(CInt(u.ProviderUserKey))
    End Function
#Region "Zona de Funcoes para o Novo Profissional"

    Public Function VerificaSeNIFDocenteExiste(ByVal nif As String) As Boolean
        ' Existence is judged by whether loading by taxpayer number produced a stored record.
        Dim p As New Professor(Professor.Columns.NumeroContribuinte, nif)
        Return Not p.IsNew
    End Function

    ''' <summary>
    ''' Used by UpsertUser to find the professor that a new account is linked to.
    ''' </summary>
    Public Function DaPKProfessorDoNIF(ByVal nif As String) As Integer
        Dim p As New Professor(Professor.Columns.NumeroContribuinte, nif)
        Return p.Pk_Professor
    End Function

#End Region

    ''' <summary>
    ''' Returns the names of professors whose timetable slot on the date of inicio covers the whole
    ''' interval from inicio to fim. The basic timetable is always read; the dated professional
    ''' timetable, joined to its professor list, is added when that subsystem exists.
    ''' </summary>
    Public Shared Function GetDocentesQueLecionam(ByVal inicio As Date, ByVal fim As Date) As List(Of String)
        Dim s = "select distinct HoraInicio, HoraTermo, FK_Professor from h_horario where Dia = '" & inicio.ToSqlDate & "'"
        Dim lr As New List(Of TempDocenteInicioFim)
        Dim dt = SQL.Q(MilaLia.Core.[Shared].BdItem.Ensino_Basico, s, SQL.EmptyParam)
        lr = dt.ToTypedList(Of TempDocenteInicioFim)

        If SubSistema.TemProfissional(False) Then
            'horarios só porcurso
            s = "select distinct HoraInicio, HoraTermo, FK_Professor from H_HorarioDatas " & vbTab & "join H_HorarioProfessores On pk_horariodatas = fk_horariodatas where Data = '" & inicio.ToSqlDate & "'"

            Dim dt2 = SQL.Q(MilaLia.Core.[Shared].BdItem.Ensino_Profissional, s, SQL.EmptyParam)
            lr.AddRange(dt2.ToTypedList(Of TempDocenteInicioFim))

        End If

        ' Keeps only slots that start at or before inicio and end at or after fim. For example, a
        ' 10:00–11:30 slot survives for 10:15–11:00 but not for 09:50–11:00.
        lr.RemoveAll(Function(x) x.GetInicio(inicio) > inicio)
        lr.RemoveAll(Function(x) x.GetFim(fim) < fim)

        ' Returning here also avoids building an IN condition over an empty key list.
        If Not lr.Any Then Return New List(Of String)

        ' Distinct keys collapse a professor who has several qualifying slots into one entry.
        Dim docs As ProfessorCollection = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, lr.Select(Function(x) x.FK_Professor).Distinct()).Load()

        Return (From p In docs
                Select p.Nome).ToList()
    End Function

    ''' <summary>
    ''' Row shape filled by ToTypedList; its property names match the selected columns. The times
    ''' are kept as strings and combined with a date through AddTime.
    ''' </summary>
    Private Class TempDocenteInicioFim
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property FK_Professor As Integer

        Public Function GetInicio(ByVal d As Date) As Date
            ' Rebuilds the date at midnight so any time part of d is dropped before the slot time
            ' is added.
            Dim res As New Date(d.Year, d.Month, d.Day)
            Return res.AddTime(HoraInicio)
        End Function

        Public Function GetFim(ByVal d As Date) As Date
            Dim res As New Date(d.Year, d.Month, d.Day)
            Return res.AddTime(HoraTermo)
        End Function
    End Class

#Region "Metodos novos APRESENTACAO"

    ''' <summary>
    ''' Creates or updates a professor from imported data and returns its key. An unknown
    ''' PK_Professor yields a new record. Each field goes through GetFilledValue with the imported
    ''' value first and the current value second.
    ''' </summary>
    Public Function GravaDocenteImportacao(docente As BriteRix.DALDTOs.DTOProfessores, LGrupos As List(Of String), user As String, ip As String) As Integer
        Dim u As New GLOBAL_.UtilService
        Dim p As New Professor(docente.PK_Professor)
        If Not p.IsNew Then
            Dim l As New LogService(user, ip)
            ' The log is written before any field changes, so it captures the record as it was.
            l.SetLog("DAE308C8-B7E4-4BD7-968E-1CF3EAFA8371", p)
        End If

        Dim autor As String = BuildBySubSonic(user, ip, 50)

        p.Nome = u.GetFilledValue(docente.Nome, p.Nome)
        p.NomeReduzido = u.GetFilledValue(docente.NomeReduzido, p.NomeReduzido)
        p.NumeroContribuinte = u.GetFilledValue(docente.NumeroContribuinte, p.NumeroContribuinte)
        p.Email = u.GetFilledValue(docente.Email, p.Email)
        p.Telefone = u.GetFilledValue(docente.Telefone, p.Telefone)
        p.NumID = u.GetFilledValue(docente.NumID, p.NumID)
        p.Fk_Escola = u.GetFilledValue(docente.FK_Escola, p.Fk_Escola)
        p.Apagado = u.GetFilledValue(docente.Apagado, p.Apagado)
        p.Fk_Pessoal = u.GetFilledValue(docente.FK_Pessoal, p.Fk_Pessoal)
        p.ProfessorExternoEscola = u.GetFilledValue(docente.Professor_ExternoEscola, p.ProfessorExternoEscola)
        p.Telefone = u.GetFilledValue(docente.Telefone, p.Telefone)
        p.NumeroDeProcesso = u.GetFilledValue(docente._NumeroProcesso, p.NumeroDeProcesso)

        p.Save(autor)

        ' Groups are de-duplicated and skipped when the list is empty. This must run after Save,
        ' so that a new record already has its Pk_Professor.
        If LGrupos.Count > 0 Then GrupoDisciplinarService.SaveListaGruposDocente(p.Pk_Professor, LGrupos.Distinct.ToList(), autor)

        Return p.Pk_Professor
    End Function

#End Region

    ''' <summary>
    ''' Deactivation is allowed for a school year only when the professor has no teaching assignment
    ''' in any class of that year (offer professor, then turno, then curricular offer, then class)
    ''' and no non-teaching activity recorded for that year.
    ''' </summary>
    Public Function VerificaSePodeDesactivarDocente(ByVal pkProfessor As Integer, anolectivo As Integer) As Boolean
        Dim res1 As Boolean = False
        Dim res2 As Boolean = False
        Using dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor).From(DALENSINOBASICO.Tables.OfertaProfessor).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).ExecuteDataSet.Tables(0)
            res1 = dt.Rows.Count > 0
        End Using

        Using dt2 As DataTable = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Tables.ProfessorActividadesNaoLectiva).Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anolectivo).And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkProfessor).ExecuteDataSet.Tables(0)
            res2 = dt2.Rows.Count > 0
        End Using
        Return Not res1 AndAlso Not res2
    End Function

#Region "Utilizadores"

    Public Function GetUserKeyFromNIF(nif As String) As Integer
        ' Maps a NIF to the user key through the professor link. UpsertUser treats a result above
        ' 0 as an existing account.
        Using dt As DataTable = DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).From(Professor.Schema).InnerJoin(LigacaoUtilizadorProfessor.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn).Where(Professor.Columns.NumeroContribuinte).IsEqualTo(nif).ExecuteDataSet().Tables(0)
            Return dt.FirstCell(0)
        End Using

    End Function

    ''' <summary>
    ''' False when the login does not exist. Otherwise the method is true unless the account is
    ''' linked to a professor with exactly this NIF. An account with no professor link yields an
    ''' empty NIF, so it counts as another user's account unless nif is also empty.
    ''' </summary>
    Public Function CheckIfThisLoginBelongToOtherUser(login As String, nif As String) As Boolean

        Dim u As MembershipUser = Membership.GetUser(login)
        If u Is Nothing Then Return False

        Dim usersnif As String = DB.Select(Professor.Columns.NumeroContribuinte).From(LigacaoUtilizadorProfessor.Schema).InnerJoin(Professor.Pk_ProfessorColumn, LigacaoUtilizadorProfessor.Fk_ProfessorColumn).Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(u.ProviderUserKey).ExecuteScalar(Of String)
        If IsNothing(usersnif) Then usersnif = ""
        Return Not usersnif = nif

    End Function

    ''' <summary>
    ''' Makes sure the professor identified by nif has a membership account. When a linked account
    ''' exists, its password and login are replaced. Otherwise a new account is created, given the
    ''' Pessoal Docente role and linked to the professor. Returns the account's provider key.
    ''' </summary>
    Public Function UpsertUser(login As String, senha As String, nif As String, email As String, username As String, ip As String) As Integer
        Dim ui As Integer = GetUserKeyFromNIF(nif)
        Dim pkDocente As Integer = DaPKProfessorDoNIF(nif)

        Dim oU As MembershipUser = Nothing
        If (ui > 0) Then oU = InovarMembership.GetUser(ui)

        If oU Is Nothing Then
            oU = InovarMembership.CreateUser(login, senha, email)
            ' The role and the link are added only for a new account; an existing account keeps
            ' its current roles and link.
            Roles.AddUserToRole(oU.UserName, "Pessoal Docente")
            CriaLigacaoEntreUtilizadorEProfessor(CInt(oU.ProviderUserKey), pkDocente, username, ip)
        Else
            Dim uo As New MembershipRolesProfiles.UserAdministration(SQL.GetConnectionString(SQL.BD.Inovar3), Membership.ApplicationName(), SQL.SqlClient)
            uo.ChangePassword(oU.UserName, senha)
            uo.ChangeLogin(oU.UserName, login)
        End If

        Return CInt(oU.ProviderUserKey)
    End Function

    ''' <summary>
    ''' Updates the email of the professor linked to this user key, and does nothing when no link
    ''' exists. The author name is cut to 50 characters before saving.
    ''' </summary>
    Public Sub UpdateEmail(pkUser As Integer, email As String, user As String)
        Dim ldp As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, pkUser)
        If ldp.IsNew Then Return
        Dim p As New Professor(ldp.Fk_Professor)
        p.Email = email
        p.Save(Left(user, 50))
    End Sub

    ''' <summary>
    ''' Copies the professor's stored email onto its linked utilizador row, after logging that row's
    ''' previous state. Nothing happens when the professor has no user link.
    ''' </summary>
    Public Sub UpdateUserEmail(pkProfessor As Integer, email As String, user As String, ip As String)
        Dim ldp As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Professor, pkProfessor)
        If ldp.IsNew Then Return
        Dim l As New LogService(user, ip)
        Dim p As New Professor(pkProfessor)
        'utilizador
        Using dt = SQL.Q(SQL.BD.Inovar3, "select * from utilizador where pk_utilizador = @pkUtilizador ", SQL.Parameter("pkUtilizador", ldp.Fk_Utilizador))
            l.SetLog("CE11F4D0-6C31-4F9A-88A9-9351C514380D", dt)
        End Using

        SQL.X(SQL.BD.Inovar3, "update utilizador set email = @email where pk_utilizador = @pkUtilizador", SQL.Parameter("pkUtilizador", ldp.Fk_Utilizador), SQL.Parameter("email", p.Email))


    End Sub

    ''' <summary>
    ''' Lists users with no profile assignment, meaning the LEFT JOIN finds no UtilizadorNoPerfil
    ''' row. Users linked to a professor are then removed, and the result maps each remaining key to
    ''' its login.
    ''' </summary>
    Public Function GetAllUsersWithNoRoles() As Dictionary(Of Integer, String)

        Dim res As New Dictionary(Of Integer, String)

        Using dt As DataTable = SQL.Q(SQL.BD.Inovar3, "SELECT PK_Utilizador, Login FROM Utilizador LEFT JOIN UtilizadorNoPerfil ON PK_Utilizador = FK_Utilizador WHERE PK_UtilizadorNoPerfil IS NULL ORDER BY Login", SQL.EmptyParam)
            res = dt.ToDictionary(Of Integer, String)("PK_Utilizador", "Login")
        End Using


        'vai procura os que estiver ligados a docentes
        Dim serviceUtil As New GLOBAL_.UtilService
        ' The keys are split by GetSplittedList with size 2000, and each part is queried
        ' separately.
        For Each rootList In serviceUtil.GetSplittedList(res.Keys.ToList(), 2000)


            Using dt As DataTable = DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador & " FK").From(LigacaoUtilizadorProfessor.Schema).Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).In(rootList).ExecuteDataSet().Tables(0)
                For Each drow As DataRow In dt.Rows
                    ' Dictionary.Remove does nothing for a key that is absent, so repeated link
                    ' rows cause no error.
                    res.Remove(drow.Try("FK", 0))
                Next

            End Using
        Next

        Return res
    End Function

    ''' <summary>
    ''' Returns the key and login of the user linked to a professor, or (0, "") when no utilizador
    ''' row matches the link's user key.
    ''' </summary>
    Public Function GetUserByPKProfessor(pkProfessor As Integer) As KeyValuePair(Of Integer, String)
        Dim lup As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Professor, pkProfessor)


        Using dt As DataTable = SQL.Q(SQL.BD.Inovar3, "SELECT PK_Utilizador, Login FROM Utilizador WHERE PK_Utilizador = @Fk_Utilizador", SQL.Parameter("Fk_Utilizador", lup.Fk_Utilizador))
            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                Return New KeyValuePair(Of Integer, String)(row.Try("PK_Utilizador", 0), row.Try("Login", ""))
            End If
        End Using

        Return New KeyValuePair(Of Integer, String)(0, "")

    End Function

    ''' <summary>
    ''' Moves a user's profile assignments and professor links to another user key. These are two
    ''' separate statements, so a failure between them leaves the profiles moved while the links
    ''' stay on the old key.
    ''' </summary>
    Public Sub ChangeUserID(pkUser As Integer, pkNewUser As Integer)
        'in MEMBERSHIP
        SQL.X(SQL.BD.Inovar3, "UPDATE UtilizadorNoPerfil SET FK_Utilizador = @pkNewUser WHERE FK_Utilizador = @pkUser", SQL.Parameter("pkNewUser", pkNewUser), SQL.Parameter("pkUser", pkUser))

        Dim q As New SubSonic.Query(LigacaoUtilizadorProfessor.Schema)
        q.QueryType = SubSonic.QueryType.Update
        q.AddUpdateSetting(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, pkNewUser)
        q.WHERE(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, pkUser)
        q.Execute()

    End Sub

    ''' <summary>
    ''' Returns a DTO for the user joined with its name row. When no user row exists, the DTO holds
    ''' zeros and empty strings. The second constructor argument is always 0 here.
    ''' </summary>
    Public Function GetUserData(pkUser As Integer) As DALDTOs.DTOUtilizadores
        Using dt As DataTable = SQL.Q(SQL.BD.Inovar3, "SELECT * FROM Utilizador LEFT JOIN NomesUtilizadores ON PK_Utilizador = FK_Utilizador WHERE PK_Utilizador = @pkUser", SQL.Parameter("pkUser", pkUser))
            If dt.Rows.Count = 0 Then Return New TalroZo.DALDTOs.DTOUtilizadores(0, 0, "", "", "", "", "")
            Dim r As DataRow = dt.Rows(0)
            Return New TalroZo.DALDTOs.DTOUtilizadores(r.Try("PK_Utilizador", 0), 0, r.Try("Nome", ""), r.Try("Login", ""), r.Try("Password", ""), r.Try("Email", ""), "")
        End Using
    End Function

    ''' <summary>
    ''' Logs the link row for this user before deleting every link with that Fk_Utilizador, so the
    ''' log keeps what was removed.
    ''' </summary>
    Public Sub DropUserProfConnection(userID As Integer, user As String, ip As String)
        Dim l As New LogService(user, ip)
        l.SetLog("8222537D-0B94-4D16-A443-3CA51A37A4F7", New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, userID))
        LigacaoUtilizadorProfessor.Delete(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, userID)
    End Sub

#End Region

End Class
End Namespace
