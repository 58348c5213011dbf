' Merges the users and teachers of one database into a separate users database and remaps every
' stored teacher id to its counterpart in an identification database. MergeUtilizadores drives the
' run. It imports teachers, matches each local teacher to an identification teacher, and snapshots
' the old foreign keys into *_Deleted columns (CriaBackUps). It then rewrites them from those
' snapshots (GeraUpdates), replicates non-teaching users (ImportaNaoDocentes) and repoints
' access-control rows (UpdateUtilizadoresAcessos). The fields cnnP, Equivalencia, lHistoria and
' the calendar-table flag are shared state that MergeUtilizadores must set before the helpers run.
' A D_Log row written at the end makes later calls exit early.
Imports System.Data.SqlClient
Imports System.Linq
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class Utilizadores
    ''' <summary>
    ''' Connection string of the source database; only MergeUtilizadores assigns it, so every helper
    ''' that uses it must be called after that assignment.
    ''' </summary>
    Dim cnnP As String
    ''' <summary>
    ''' Accumulates one Historico per processed teacher or user across all helpers; it is never
    ''' cleared, so it grows if the same instance is used for more than one run.
    ''' </summary>
    Dim lHistoria As New List(Of Historico)

#Region " Update Utilizadores Acessos"
    ''' <summary>
    ''' Maps a local user key to the key of the same user in the users database. It starts as the
    ''' result of the teacher import and is extended by ImportaNaoDocentes, so
    ''' UpdateUtilizadoresAcessos must run after both.
    ''' </summary>
    Dim Equivalencia As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Repoints access-control rows from each local user to its mapped user. All primary keys are
    ''' read before any update executes. With pairs 3→5 and 5→8, the rows of user 3 end at 5 and are
    ''' not moved again to 8.
    ''' </summary>
    Private Sub UpdateUtilizadoresAcessos()
        Dim lQueries As New List(Of String)
        For Each UtilizadorEquivalente As KeyValuePair(Of Integer, Integer) In Equivalencia
            Dim lConAcessos As DAL.ControloAcessoCollection = New DAL.ControloAcessoCollection() _
      .Where(DAL.ControloAcesso.Columns.Fk_Utilizador, UtilizadorEquivalente.Key).Load
            ' Selecting by primary key, rather than by fk_utilizador, pins the exact rows
            ' belonging to the old user at read time.
            Dim lControloAcessos As IEnumerable(Of Integer) = lConAcessos.Select(Function(x) x.Pk_ControloAcesso).Distinct
            lQueries.Add("update d_ControloAcessos set fk_utilizador = " & UtilizadorEquivalente.Value & " where pk_controloacesso in " & DAL.UtilService.BuildIN(lControloAcessos, ""))
        Next
        ' Every update is sent as one semicolon-joined batch, and nothing is executed when the map
        ' produced no queries.
        If lQueries.Count > 0 Then MilaLia.Core.SQL.X(cnnP, String.Join(";", lQueries))

    End Sub
#End Region

#Region "Merge Utilizadores"
    'Vai transferir todos os utilizadores e professores do iNOVARPROF para o Profissional
    Public Sub MergeUtilizadores(cnnUtilizadores As String)
        Dim u As New DAL.UtilService
        ' cnnP must be set here before any helper runs, since CheckTabelaDLogExiste, CriaBackUps
        ' and GeraUpdates all read it.
        cnnP = DataService.GetInstance("SubSonicProvider").DefaultConnectionString
        Dim cnnInovarIdentificacao = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString

        ' When the given users connection does not pass the check, the source database itself is
        ' used as the users database.
        If Not New ImpProfessoresProfissional().VerificaCnnUtilizadores(cnnUtilizadores, cnnP) Then
            cnnUtilizadores = cnnP
        End If
        ' The log table must exist before the log row is loaded on the next lines, otherwise that
        ' lookup would fail.
        CheckTabelaDLogExiste()
        'Verificar se a fusção já foi feita, se já foi, sai daqui.
        Dim l As New DAL.Log(DAL.Log.Columns.Tipo, "Cenas dos utilizadores")
        ' Loading the log by its type finds an existing row when a previous run completed; IsNew
        ' is then False and the merge is skipped entirely.
        If Not l.IsNew Then Exit Sub

        'Vai buscar os professores do Profissional antes e chama a função de importação
        Dim impP As New ImpProfessoresProfissional
        ' The teacher import returns the initial local-to-users-database user map that the rest of
        ' the run extends.
        Equivalencia = impP.Importa(False, cnnUtilizadores)

        '1. Importa IDProfessor
        Dim RES = New DAL.ProfessorCollection().Load
        ' With no local teachers there is nothing to remap, so the completion log is written at
        ' once and later calls will also exit early.
        If RES.Count = 0 Then
            Dim vLog = New DAL.Log
            vLog.Tipo = "Cenas dos utilizadores"
            vLog.Descricao = ""
            vLog.Save()
            Exit Sub
        End If

        '2. Importa AP - Utilizadores - passar para IPROF Profissional - usar import de professores

        'ver se existe a tabela P_CalendarioReunioesProfissional, caso não exista não temos em conta os updates da mesma
        Try
            ' Probes for the optional calendar table by selecting from it; any exception is taken
            ' to mean the table is absent. The flag then gates its columns in CriaBackUps and
            ' GeraUpdates.
            MilaLia.Core.SQL.X(cnnInovarIdentificacao, "SELECT * FROM P_CalendarioReunioesProfissional")
            ExisteTabela_PCalendarioReunioesProfissional = True
        Catch ex As Exception
            ExisteTabela_PCalendarioReunioesProfissional = False
        End Try

        Dim ExistingProfs As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Load.GetList()
        ' Collects local teacher key → identification teacher key pairs; only matched teachers get
        ' an entry, and these pairs drive the id rewrite later.
        Dim equivalenciaProfessores As New Dictionary(Of Integer, Integer)
        ' Login and password of every user in the users database, used below to report the new
        ' credentials of matched teachers.
        Dim tUtilizadores As DataTable = MilaLia.Core.SQL.Q(cnnUtilizadores, "SELECT PK_Utilizador, Login, Password FROM Utilizador ")
        Dim ExistingUsers As List(Of DAL.Utilizador) = _
            New DAL.UtilizadorCollection().Where(DAL.Utilizador.Columns.Fk_Professor, SubSonic.Comparison.NotEquals, 0).Load.GetList()
        Dim Perfis As List(Of DAL.UtilizadorEmPerfil) = New DAL.UtilizadorEmPerfilCollection().Where(DAL.UtilizadorEmPerfil.Columns.Fk_Utilizador, SubSonic.Comparison.[In], ExistingUsers.Distinct(Of Integer)(DAL.Utilizador.Columns.Pk_Utilizador)).Load.GetList()
        Dim AllPerfis As List(Of DAL.Perfil) = New DAL.PerfilCollection().Load.GetList
        ' For these two designations, CheckPerfil ensures that a same-named profile exists in the
        ' users database, creating it if missing; the returned id is not needed here.
        For Each vPerfil As DAL.Perfil In AllPerfis
            Select Case vPerfil.Designacao
                Case "Contabilidade", "Coordenador Ensino Profissional"
                    CheckPerfil(cnnUtilizadores, vPerfil)
            End Select
        Next

        For Each RegistoProf As DAL.Professor In RES
            'Pode existir um professor sem NumeroContribuinte ou sem NumeroIdentificacao
            Dim NumeroContribuinte As String = RegistoProf.NumeroContribuinte
            Dim NumeroIdentificacao As String = RegistoProf.NumeroIdentificacao
            Dim Nome As String = RegistoProf.Nome

            Dim ProfExiste As DALIDENT.Professor = Nothing
            ' Matching falls through three keys. The tax number is tried first when numeric, then
            ' the identification number when numeric, then the exact name. For example, an empty
            ' tax number with identification "12345678" is matched by NumID. Find returns the
            ' first hit, or Nothing.
            If IsNumeric(NumeroContribuinte) Then
                ProfExiste = ExistingProfs.Find(Function(x) x.NumeroContribuinte = NumeroContribuinte)
            Else
                If IsNumeric(NumeroIdentificacao) Then
                    ProfExiste = ExistingProfs.Find(Function(x) x.NumID = NumeroIdentificacao)
                Else
                    ProfExiste = ExistingProfs.Find(Function(x) x.Nome = Nome)
                End If
            End If

            Dim FKProfessor As Integer = RegistoProf.Pk_Professor
            ' A professor with no user gets a history entry, and an id remap only when matched.
            Dim RegistoUtilizador As DAL.Utilizador = ExistingUsers.Find(Function(x) x.Fk_Professor = FKProfessor)
            If RegistoUtilizador Is Nothing Then
                lHistoria.Add(New Historico(RegistoProf.Pk_Professor, 0, "", "", "", "", "Professor sem utilizador", 0, 0, "Profissional", "", RegistoProf.Nome, u.TryGetValue(RegistoProf.Email, "")))
                If ProfExiste IsNot Nothing Then equivalenciaProfessores(RegistoProf.Pk_Professor) = ProfExiste.Pk_Professor
                Continue For
            End If
            ' Collects the profile links of this teacher's user so that their designations can be
            ' recorded in the history entry.
            Dim RelacoesUtilizadoresPerfis As List(Of DAL.UtilizadorEmPerfil) = Perfis.FindAll(Function(x) x.Fk_Utilizador = RegistoUtilizador.Pk_Utilizador)
            Dim Perfil As List(Of DAL.Perfil) = AllPerfis.FindAll(Function(x) RelacoesUtilizadoresPerfis.Select(Function(f) f.Fk_Perfil).Distinct().Contains(x.Pk_Perfil))
            Dim lPerfis = Perfil.Select(Function(x) x.Designacao).Distinct
            ' A user without a matched identification teacher is recorded with its old credentials
            ' but gets no id remap, so its data keeps the old teacher key.
            If ProfExiste Is Nothing Then  'Não existe o professor...
                lHistoria.Add(New Historico(RegistoProf.Pk_Professor, 0, RegistoUtilizador.Login, "", RegistoUtilizador.Password, "", "Professor não encontrado", RegistoUtilizador.Pk_Utilizador, 0, "Profissional", String.Join(";", lPerfis), RegistoProf.Nome, u.TryGetValue(RegistoProf.Email, "")))
                Continue For
            End If
            ' From here on the teacher is matched, so its key is queued for remapping whether or
            ' not new credentials are found below.
            equivalenciaProfessores(RegistoProf.Pk_Professor) = ProfExiste.Pk_Professor
            Dim LogIn As String = ""
            Dim PassW As String = ""
            'Se já existir o login no cenas dos utilizadores, troca-se
            'Para ir buscar o login a password da nossa ferramenta utilizamos este "Equivalencia" do cenas dos utilizadores
            If Equivalencia.ContainsKey(RegistoUtilizador.Pk_Utilizador) Then
                ' The new login and password are taken from the users-database row of the mapped
                ' user. If the user has no mapping or that row is missing, both stay empty in the
                ' history entry.
                If tUtilizadores.Select("PK_Utilizador = " & Equivalencia(RegistoUtilizador.Pk_Utilizador) & "").Length > 0 Then
                    LogIn = tUtilizadores.Select("PK_Utilizador = " & Equivalencia(RegistoUtilizador.Pk_Utilizador) & "")(0)("Login")
                    PassW = tUtilizadores.Select("PK_Utilizador = " & Equivalencia(RegistoUtilizador.Pk_Utilizador) & "")(0)("Password")
                End If
            End If
            ' IDProfessorNovo records the identification teacher key, the same value stored in
            ' equivalenciaProfessores for this teacher.
            lHistoria.Add(New Historico(RegistoProf.Pk_Professor, ProfExiste.Pk_Professor, RegistoUtilizador.Login, LogIn, RegistoUtilizador.Password, PassW, "Professor encontrado", RegistoUtilizador.Pk_Utilizador, 0, "Profissional", String.Join(";", lPerfis), RegistoProf.Nome, u.TryGetValue(RegistoProf.Email, "")))
        Next

        Try
            ' These foreign keys are dropped before ids are rewritten so that the new values are
            ' not rejected by them. Any failure, such as a constraint that no longer exists, is
            ' swallowed by the empty Catch, and the run continues.
            MilaLia.Core.SQL.X(cnnP, "ALTER TABLE M_LinhaMatriculaRegistoAvaliacao DROP CONSTRAINT FK_M_LinhaMatriculaRegistoAvaliacao_P_Professor; " &
  "ALTER TABLE M_LinhaMatriculaRegistoAvaliacao DROP CONSTRAINT FK_M_LinhaMatriculaRegistoAvaliacao_M_LinhaMatricula; " &
  "ALTER TABLE M_MatriculaComportamentoAluno DROP CONSTRAINT FK_M_MatriculaComportamentoAluno_P_Professor; " &
  "ALTER TABLE M_MatriculaComportamentoAluno DROP CONSTRAINT FK_M_MatriculaComportamentoAluno_M_Matricula; " &
  "ALTER TABLE M_ProfessorTurno DROP CONSTRAINT FK_M_ProfessorTurno_P_Professor; " &
  "ALTER TABLE M_ProfessorTurno DROP CONSTRAINT FK_M_ProfessorTurno_M_OfertaTurno")
        Catch ex As Exception
        End Try

        ' The backup columns must be created and filled before GeraUpdates runs, because every
        ' rewrite filters on the *_Deleted copy of the old key.
        CriaBackUps()

        Dim lQuery As String = ""
        ' GeraUpdates executes each pair's updates immediately and returns the source-database
        ' part of the script; lQuery only keeps that text for the saved model.
        For Each user As KeyValuePair(Of Integer, Integer) In equivalenciaProfessores
            lQuery &= GeraUpdates(user.Key, user.Value)
        Next

        ' Non-teaching users are replicated before the access-control update, because they add
        ' entries to Equivalencia that the update needs.
        ImportaNaoDocentes(cnnUtilizadores)
        UpdateUtilizadoresAcessos()

        ' The history and executed script are saved under a fixed name that GetSerializedModel
        ' later reads back.
        NewModelPersistence.SerializeModel(New BigDataForMP(lHistoria, lQuery), "Profissional-Utilizadores")
        ' The completion log is written last, so a run that throws earlier leaves no log and is
        ' attempted again on the next call.
        Dim vLog2 As New DAL.Log
        vLog2.Tipo = "Cenas dos utilizadores"
        vLog2.Descricao = ""
        vLog2.Save()
    End Sub

    ''' <summary>
    ''' Reads back the history and script saved under the same name used at the end of
    ''' MergeUtilizadores.
    ''' </summary>
    Public Function GetSerializedModel() As BigDataForMP
        Return NewModelPersistence.DeSerializeModel(Of BigDataForMP)("Profissional-Utilizadores")
    End Function

    ''' <summary>
    ''' Adds a nullable *_Deleted column next to each teacher foreign key and copies the current key
    ''' into it, in both databases. The table/column pairs must match those rewritten by
    ''' GeraUpdates, because each rewrite matches rows on that copy.
    ''' </summary>
    Private Sub CriaBackUps()
        Dim CNNInovarIdentificacao As String = SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        ' {0} is the table and {1} the column. ("A_FichaAlunoApoio", "FK_ProfessorApoio") becomes
        ' "ALTER TABLE A_FichaAlunoApoio ADD FK_ProfessorApoio_Deleted INT NULL; ".
        Dim AlterScript_Backup As String = "ALTER TABLE {0} ADD {1}_Deleted INT NULL; "
        Dim UpdateScript_Backup As String = "UPDATE {0} SET {1}_Deleted = {1}; "
        Dim Altera_Profissional As String = ""
        'Ficheiros de avaliação qualitativa
        Altera_Profissional &= String.Format(AlterScript_Backup, "A_FichaAlunoApoio", "FK_ProfessorApoio")
        Altera_Profissional &= String.Format(AlterScript_Backup, "A_SumarioApoioApagado", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "A_SumarioApoioIndividual", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "D_CalendarioEpocaRecuperacao", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_ActasDireccaoCurso", "FK_Presidente")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_ActasDireccaoCurso", "FK_Secretario")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_EquipaPedagogicaActas", "FK_Presidente")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_EquipaPedagogicaActas", "FK_Secretario")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_LinhaMatriculaRegistoAvaliacao", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_MatriculaAlunoFCT", "FK_ProfessorOrientador")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_MatriculaAlunoPAP", "FK_ProfessorOrientador")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_MatriculaComportamentoAluno", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_ProfessorTurno", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_ProfessorTurno", "FK_ProfessorSubstitui")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_Turma", "FK_ProfessorDirectorCurso")
        Altera_Profissional &= String.Format(AlterScript_Backup, "M_Turma", "FK_ProfessorDirectorTurma")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorAgenda", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorCargaHoraria", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSinteses", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSintesesFaltas", "FK_ProfessorSintese")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSumario", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSumarioApagado", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSumarioLog", "FK_Professor")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_ProfessorSumarioLog", "FK_ProfessorInicial")
        Altera_Profissional &= String.Format(AlterScript_Backup, "P_SumarioDTurmaDCurso", "FK_Professor")
        ' The ALTER batch runs on its own before the UPDATE batch; SQL Server resolves column
        ' names per batch, so the copies could not reference the new columns within the same
        ' batch.
        MilaLia.Core.SQL.X(cnnP, Altera_Profissional, 6000000)

        Dim Update_Profissional As String = ""
        'Ficheiros de avaliação qualitativa
        Update_Profissional &= String.Format(UpdateScript_Backup, "A_FichaAlunoApoio", "FK_ProfessorApoio")
        Update_Profissional &= String.Format(UpdateScript_Backup, "A_SumarioApoioApagado", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "A_SumarioApoioIndividual", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "D_CalendarioEpocaRecuperacao", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_ActasDireccaoCurso", "FK_Presidente")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_ActasDireccaoCurso", "FK_Secretario")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_EquipaPedagogicaActas", "FK_Presidente")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_EquipaPedagogicaActas", "FK_Secretario")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_LinhaMatriculaRegistoAvaliacao", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_MatriculaAlunoFCT", "FK_ProfessorOrientador")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_MatriculaAlunoPAP", "FK_ProfessorOrientador")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_MatriculaComportamentoAluno", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_ProfessorTurno", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_ProfessorTurno", "FK_ProfessorSubstitui")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_Turma", "FK_ProfessorDirectorCurso")
        Update_Profissional &= String.Format(UpdateScript_Backup, "M_Turma", "FK_ProfessorDirectorTurma")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorAgenda", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorCargaHoraria", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSinteses", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSintesesFaltas", "FK_ProfessorSintese")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSumario", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSumarioApagado", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSumarioLog", "FK_Professor")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_ProfessorSumarioLog", "FK_ProfessorInicial")
        Update_Profissional &= String.Format(UpdateScript_Backup, "P_SumarioDTurmaDCurso", "FK_Professor")
        MilaLia.Core.SQL.X(cnnP, Update_Profissional, 6000000)

        ' The identification database gets the same backup for its teacher columns, which
        ' GeraUpdates rewrites through a separate connection.
        Dim Altera_Identificacao As String = ""
        Altera_Identificacao &= String.Format(AlterScript_Backup, "E_EmailEnviado", "FK_Professor")
        Altera_Identificacao &= String.Format(AlterScript_Backup, "P_NotificacaoProfessor", "FK_ProfessorProfissional")
        Altera_Identificacao &= String.Format(AlterScript_Backup, "P_NotificacaoProfessor", "FK_ProfessorDestinatarioProfissional")
        ' The calendar columns are backed up only when the probe in MergeUtilizadores found that
        ' table, matching the same guard in GeraUpdates.
        If ExisteTabela_PCalendarioReunioesProfissional Then
            Altera_Identificacao &= String.Format(AlterScript_Backup, "P_CalendarioReunioesProfissional", "FK_ProfessorPresidente")
            Altera_Identificacao &= String.Format(AlterScript_Backup, "P_CalendarioReunioesProfissional", "FK_ProfessorSecretario")
        End If
        MilaLia.Core.SQL.X(CNNInovarIdentificacao, Altera_Identificacao, 6000000)


        Dim Update_Identificacao As String = ""
        Update_Identificacao &= String.Format(UpdateScript_Backup, "E_EmailEnviado", "FK_Professor")
        Update_Identificacao &= String.Format(UpdateScript_Backup, "P_NotificacaoProfessor", "FK_ProfessorProfissional")
        Update_Identificacao &= String.Format(UpdateScript_Backup, "P_NotificacaoProfessor", "FK_ProfessorDestinatarioProfissional")
        If ExisteTabela_PCalendarioReunioesProfissional Then
            Update_Identificacao &= String.Format(UpdateScript_Backup, "P_CalendarioReunioesProfissional", "FK_ProfessorPresidente")
            Update_Identificacao &= String.Format(UpdateScript_Backup, "P_CalendarioReunioesProfissional", "FK_ProfessorSecretario")
        End If
        MilaLia.Core.SQL.X(CNNInovarIdentificacao, Update_Identificacao, 600000)

    End Sub

#Region "Script de replicação dos dados - Com Backups"
    ''' <summary>
    ''' Replicates users that are not linked to a teacher. A login that already exists in the users
    ''' database, compared case-insensitively, is only mapped to that existing user. Otherwise a new
    ''' user is created with the translated profiles, and the new key is added to Equivalencia.
    ''' </summary>
    Private Sub ImportaNaoDocentes(ByVal cnnUtilizador As String)
        Dim lUtilizadores As List(Of DAL.Utilizador) = New DAL.UtilizadorCollection().Where(DAL.Utilizador.Columns.Fk_Professor, 0).Load.GetList
        ' Profile links are loaded once for all these users and filtered per user in the loop,
        ' avoiding one query per user.
        Dim lPerfisEmUtilizadores As List(Of DAL.UtilizadorEmPerfil) = New DAL.UtilizadorEmPerfilCollection().Where(DAL.UtilizadorEmPerfil.Columns.Fk_Utilizador, SubSonic.Comparison.[In], lUtilizadores.Distinct(Of Integer)(DAL.Utilizador.Columns.Pk_Utilizador)).Load.GetList
        Dim lPerfis As List(Of DAL.Perfil) = New DAL.PerfilCollection().Load.GetList

        'Login de utilizadores NAO DOCENTES ( != 0)
        Dim LoginsNaoDocentes As IEnumerable(Of String) = lUtilizadores.Distinct(Of String)(DAL.Utilizador.Columns.Login).Select(Function(x) x.ToUpper)
        ' Matching is done on upper-cased logins on both sides, so "Maria" here matches "MARIA" in
        ' the users database.
        Dim tUtilizadoresIprof As DataTable = MilaLia.Core.SQL.Q(cnnUtilizador, "SELECT UPPER(Login) AS LoginUP, PK_Utilizador, Login FROM Utilizador WHERE UPPER(Login) in " & DAL.UtilService.BuildIN(LoginsNaoDocentes))
        'Só os utilizadores que não estão em IPROF (login)
        Dim UtilizadoresUpperCase As List(Of String) = tUtilizadoresIprof.Distinct(Of String)("LoginUP")

        'Perfis e EquivalenciasPerfis
        Dim equivPerfil As Dictionary(Of Integer, Integer) = CriaEquivalenciasPerfis(cnnUtilizador)

        For Each U As DAL.Utilizador In lUtilizadores
            'SE O UTILIZADOR JÁ EXISTIR VAI BUSCAR ID POR EQUIVALENCIA AO login
            If UtilizadoresUpperCase.Contains(U.Login.ToUpper) Then
                ' Single quotes are doubled for the DataTable filter, so a login such as O'Neil is
                ' searched as 'O''NEIL'.
                If tUtilizadoresIprof.Select("LoginUP = '" & Replace(U.Login.ToUpper, "'", "''") & "'").Count > 0 Then
                    Dim IDUtilizadorIprof As Integer = tUtilizadoresIprof.Select("LoginUP = '" & Replace(U.Login.ToUpper, "'", "''") & "'")(0)("PK_Utilizador")
                    Equivalencia(U.Pk_Utilizador) = IDUtilizadorIprof
                End If
                Continue For
            End If

            'SE O UTILIZADOR NÃO EXISTIR VAI BUSCAR OS PERFIS
            Dim lUsers As List(Of DAL.UtilizadorEmPerfil) = lPerfisEmUtilizadores.FindAll(Function(x) x.Fk_Utilizador = U.Pk_Utilizador)

            'Lista de IDs dos perfis do PROFISSIONAL
            Dim lPerfilIDs As New List(Of Integer)
            For Each map As DAL.UtilizadorEmPerfil In lUsers
                Dim Perfil As DAL.Perfil = lPerfis.Find(Function(x) x.Pk_Perfil = map.Fk_Perfil)

                'Verifica se Perfil Existe, se não existir cria-o. IDperfilIPROF tem o ID do Perfil que existe em IPROF
                Dim IDperfilIPROF As Integer = 0
                ' Profiles without a fixed translation are found or created by designation. A
                ' fixed translation whose target was not found holds 0 and therefore lands in the
                ' 0 branch below.
                If Not equivPerfil.ContainsKey(Perfil.Pk_Perfil) Then
                    IDperfilIPROF = CheckPerfil(cnnUtilizador, Perfil)
                Else : IDperfilIPROF = equivPerfil(Perfil.Pk_Perfil)
                End If

                'Não sei se é suposto acontecer
                If IDperfilIPROF = 0 Then
                    ' A profile that resolves to 0 is logged once per such link, and the user is
                    ' still created with the remaining profiles.
                    lHistoria.Add(New Historico(0, 0, U.Login, "", U.Password, "", "Utilizador Sem Perfil", U.Pk_Utilizador, 0, "Profissional", "", U.NomeUtilizador, ""))
                Else : lPerfilIDs.Add(IDperfilIPROF)
                End If
            Next

            ' Designations are loaded from the database only to fill the profile list of the
            ' history entry.
            Dim Perfis As DAL.PerfilCollection = New DAL.PerfilCollection() _
            .Where(DAL.Perfil.Columns.Pk_Perfil, SubSonic.Comparison.[In], lUsers.Select(Function(x) x.Fk_Perfil).Distinct.ToList).Load
            Dim PerfisUser As New List(Of String)
            If Perfis.Count > 0 Then PerfisUser = Perfis.Select(Function(x) x.Designacao).Distinct.ToList
            ' The password is encrypted with the membership key before insertion; CriaUtilizador
            ' returns 0 when the login already exists or the new row cannot be read back.
            Dim UtilizadorID As Integer = CriaUtilizador(U.Login, StringExt.Encrypt(U.Password, MilaLia.Core.Ext.Keys.MembershipPasswordHash), U.NomeUtilizador, U.Email, lPerfilIDs, PerfisUser, cnnUtilizador, U.Pk_Utilizador, U.NomeUtilizador)
            ' Adding the login here sends a later user with the same login, in any case, to the
            ' existing-user branch; that user then gets no mapping because the table was not
            ' reloaded.
            UtilizadoresUpperCase.Add(U.Login.ToUpper)
            If UtilizadorID <> 0 Then Equivalencia(U.Pk_Utilizador) = UtilizadorID
        Next

    End Sub

    ''' <summary>
    ''' Builds one rewrite that matches on the backup column rather than the live one. Rows already
    ''' rewritten by an earlier pair keep their backup value and are not matched again. With 5→7
    ''' then 7→9, rows originally 5 end at 7, not 9.
    ''' </summary>
    Private Function ChangeProfID(ByVal idProf As Integer, ByVal newid As Integer, ByVal tableName As String, ByVal colIDProf As String) As String
        Return "UPDATE " & tableName & " SET " & colIDProf & " = " & newid & " WHERE " & colIDProf & "_Deleted = " & idProf & "; "
    End Function

    ''' <summary>
    ''' Rewrites every teacher foreign key from idProf to newid in both databases and executes the
    ''' statements at once. Only the source-database part is returned; it is the text that
    ''' MergeUtilizadores stores.
    ''' </summary>
    Private Function GeraUpdates(ByVal idProf As Integer, ByVal newid As Integer) As String
        Dim CNNInovarIdentificacao As String = SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        Dim lScripts As String = ""
        lScripts &= ChangeProfID(idProf, newid, "A_FichaAlunoApoio", "FK_ProfessorApoio")
        lScripts &= ChangeProfID(idProf, newid, "A_SumarioApoioApagado", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "A_SumarioApoioIndividual", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "D_CalendarioEpocaRecuperacao", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "M_ActasDireccaoCurso", "FK_Presidente")
        lScripts &= ChangeProfID(idProf, newid, "M_ActasDireccaoCurso", "FK_Secretario")
        lScripts &= ChangeProfID(idProf, newid, "M_EquipaPedagogicaActas", "FK_Presidente")
        lScripts &= ChangeProfID(idProf, newid, "M_EquipaPedagogicaActas", "FK_Secretario")
        lScripts &= ChangeProfID(idProf, newid, "M_LinhaMatriculaRegistoAvaliacao", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "M_MatriculaAlunoFCT", "FK_ProfessorOrientador")
        lScripts &= ChangeProfID(idProf, newid, "M_MatriculaAlunoPAP", "FK_ProfessorOrientador")
        lScripts &= ChangeProfID(idProf, newid, "M_MatriculaComportamentoAluno", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "M_ProfessorTurno", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "M_ProfessorTurno", "FK_ProfessorSubstitui")
        lScripts &= ChangeProfID(idProf, newid, "M_Turma", "FK_ProfessorDirectorCurso")
        lScripts &= ChangeProfID(idProf, newid, "M_Turma", "FK_ProfessorDirectorTurma")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorAgenda", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorCargaHoraria", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSinteses", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSintesesFaltas", "FK_ProfessorSintese")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSumario", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSumarioApagado", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSumarioLog", "FK_Professor")
        lScripts &= ChangeProfID(idProf, newid, "P_ProfessorSumarioLog", "FK_ProfessorInicial")
        lScripts &= ChangeProfID(idProf, newid, "P_SumarioDTurmaDCurso", "FK_Professor")
        MilaLia.Core.SQL.X(cnnP, lScripts, 6000000)

        'Concatenar Tabelas de Identificação
        MilaLia.Core.SQL.X(CNNInovarIdentificacao, "UPDATE E_EmailEnviado SET FK_Professor = " & newid & " WHERE FK_Professor_Deleted = " & idProf & " AND Programa IN ('MIRETEC-PROFISSIONAL','INOVAR-PROFISSIONAL')", 6000000)
        MilaLia.Core.SQL.X(CNNInovarIdentificacao, "UPDATE P_NotificacaoProfessor SET FK_ProfessorProfissional = " & newid & " WHERE FK_ProfessorProfissional_Deleted = " & idProf & " ", 6000000)
        MilaLia.Core.SQL.X(CNNInovarIdentificacao, "UPDATE P_NotificacaoProfessor SET FK_ProfessorDestinatarioProfissional = " & newid & " WHERE FK_ProfessorDestinatarioProfissional_Deleted = " & idProf & " ", 6000000)
        ' Same guard as in CriaBackUps, because the backup columns of this table exist only when
        ' the table was found.
        If ExisteTabela_PCalendarioReunioesProfissional Then
            MilaLia.Core.SQL.X(CNNInovarIdentificacao, "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorPresidente = " & newid & " WHERE FK_ProfessorPresidente_Deleted = " & idProf & " ", 6000000)
            MilaLia.Core.SQL.X(CNNInovarIdentificacao, "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorSecretario = " & newid & " WHERE FK_ProfessorSecretario_Deleted = " & idProf & " ", 6000000)
        End If
        Return lScripts
    End Function

#End Region

    ''' <summary>
    ''' Returns the users-database key of the profile with the same designation under the
    ''' application found by name. The profile is inserted if missing and then read back. The result
    ''' is 0 when it still cannot be found, and idAplicacao is 0 if the application row is missing.
    ''' </summary>
    Private Function CheckPerfil(ByVal cnn As String, ByVal perfil As DAL.Perfil) As Integer
        Dim idAplicacao As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "SELECT PK_Aplicacao FROM Aplicacao WHERE Nome = 'InovarAlunos'"), 0)
        Dim pUtilizador As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = '" & Replace(perfil.Designacao, "'", "''") & "' and FK_Aplicacao = " & idAplicacao), 0)
        ' An existing profile is reused, so calling this repeatedly for one designation never
        ' inserts duplicates.
        If pUtilizador <> 0 Then Return pUtilizador
        MilaLia.Core.SQL.X(cnn, "insert into PerfilDaAplicacao (nome, FK_Aplicacao) values ('" & Replace(perfil.Designacao, "'", "''") & "', " & idAplicacao & ")")
        Return DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = '" & Replace(perfil.Designacao, "'", "''") & "' and FK_Aplicacao = " & idAplicacao), 0)
    End Function

    ''' <summary>
    ''' Builds the fixed local-profile → users-database-profile map for four pairs. A target profile
    ''' that is not found maps to 0, which ImportaNaoDocentes logs as a user without a profile.
    ''' </summary>
    Private Function CriaEquivalenciasPerfis(ByVal cnn As String) As Dictionary(Of Integer, Integer)
        Dim equivalenciaPerfis As New Dictionary(Of Integer, Integer)

        Dim idAplicacao As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "SELECT PK_Aplicacao FROM Aplicacao WHERE Nome = 'InovarAlunos'"), 0)

        ' Each local profile is loaded by its designation, and its primary key becomes the
        ' dictionary key.
        Dim ADMIN As New DAL.Perfil(DAL.Perfil.Columns.Designacao, "Administrador")
        Dim AdministradorA As Integer = ADMIN.Pk_Perfil
        Dim AdminGAT As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = 'Supervisor' and FK_Aplicacao = " & idAplicacao), 0)
        equivalenciaPerfis(AdministradorA) = AdminGAT

        Dim DOC As New DAL.Perfil(DAL.Perfil.Columns.Designacao, "Professor")
        Dim Docente As Integer = DOC.Pk_Perfil
        Dim Pessoal_Docente As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = 'Pessoal Docente' and FK_Aplicacao = " & idAplicacao), 0)
        equivalenciaPerfis(Docente) = Pessoal_Docente

        Dim ServAdmin As New DAL.Perfil(DAL.Perfil.Columns.Designacao, "Serviços Administrativos")
        Dim ServicosAdministrativos As Integer = ServAdmin.Pk_Perfil
        Dim Pessoal_Administrativo As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = 'Pessoal Administrativo' and FK_Aplicacao = " & idAplicacao), 0)
        equivalenciaPerfis(ServicosAdministrativos) = Pessoal_Administrativo

        Dim Exec As New DAL.Perfil(DAL.Perfil.Columns.Designacao, "Executivo")
        Dim Executivo As Integer = Exec.Pk_Perfil
        Dim Concelho_Executivo As Integer = DataTables.FirstCell(MilaLia.Core.SQL.Q(cnn, "select PK_PerfilDaAplicacao from PerfilDaAplicacao where nome = 'Concelho Executivo' and FK_Aplicacao = " & idAplicacao), 0)
        equivalenciaPerfis(Executivo) = Concelho_Executivo

        Return equivalenciaPerfis
    End Function

    ''' <summary>
    ''' Creates one user in the users database with its profile links and display name, and returns
    ''' the new key, or 0 when the login already exists or the inserted row cannot be found again.
    ''' idUtilizador is only recorded in the history.
    ''' </summary>
    Private Function CriaUtilizador(ByVal vLogin As String, ByVal vPass As String, ByVal vNomeUtilizador As String, ByVal vEmail As String, ByVal listavIDPerfil As List(Of Integer), ByVal lperfis As List(Of String),
                                    ByVal cnnU As String, ByVal idUtilizador As Integer, ByVal nomeUtilizador As String) As Integer
        'Verifica se já existe o login na BD. Isto não deve acontecer porque a query de dados já o verifica
        Dim t As DataTable = MilaLia.Core.SQL.Q(cnnU, "SELECT * FROM Utilizador WHERE Login = '" & Replace(vLogin, "'", "''") & "'")
        'Ou cria um registo novo no Utilizador ou devolve mensagem a dizer que já existia
        If t.Rows.Count > 0 Then Return 0

        Dim ConteudoEmail As String = "no.email@nowhere.com"
        ' A blank or whitespace-only e-mail is replaced by the placeholder, so the inserted Email
        ' column is never empty.
        If Trim(vEmail) <> "" Then ConteudoEmail = vEmail

        MilaLia.Core.SQL.X(cnnU, "INSERT INTO Utilizador (Login, Password, Email, EscolaSede, PodeApagar) VALUES ('" & Replace(vLogin, "'", "''") & "', '" & Replace(vPass, "'", "''") & "', '" & Replace(ConteudoEmail, "'", "''") & "', 1, 1)")

        'Pode ser =0 se não conseguir gravar o registo
        Dim idUtilizadorAP As Integer = DaIDUtilizador(vLogin, vPass, cnnU)
        If idUtilizadorAP = 0 Then Return 0

        'Obtém o ID do Utilizador criado (outro update)
        'Adiciona Perfils ASS - Associação Utilizador Perfil e Instituição mais recente
        For Each idPerfil As Integer In listavIDPerfil
            MilaLia.Core.SQL.X(cnnU, "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (" & idUtilizadorAP & ", " & idPerfil & ", 1)")
        Next

        MilaLia.Core.SQL.X(cnnU, "INSERT INTO NomesUtilizadores (FK_Utilizador, Nome, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & idUtilizadorAP & ", '" & Replace(nomeUtilizador, "'", "''") & "', GETDATE(), 'FUSAO UTILIZADORES', GETDATE(), 'FUSAO UTILIZADORES')")
        ' The history stores the login and encrypted password both as original and new, because
        ' the user was copied unchanged.
        lHistoria.Add(New Historico(0, 0, vLogin, vLogin, vPass, vPass, "Utilizador replicado", idUtilizador, 0, "Profissional", String.Join(";", lperfis), nomeUtilizador, ConteudoEmail))
        Return idUtilizadorAP
    End Function

    ''' <summary>
    ''' Returns the key of the user with this exact login and password, or 0 when none exists; GROUP
    ''' BY collapses duplicates to one row per key.
    ''' </summary>
    Private Function DaIDUtilizador(ByVal Login As String, ByVal Passw As String, ByVal cnn As String) As Integer
        Dim tProtege As DataTable = MilaLia.Core.SQL.Q(cnn, "SELECT PK_Utilizador FROM Utilizador WHERE (Login = '" & Replace(Login, "'", "''") & "') AND (Password = '" & Replace(Passw, "'", "''") & "') GROUP BY PK_Utilizador")
        Return DataTables.FirstCell(tProtege, 0)
    End Function
#End Region

    ''' <summary>
    ''' One audit record per processed teacher or user. Metodo holds the outcome text set by the
    ''' callers, such as a teacher with no user, an unmatched teacher, a matched teacher, a user
    ''' without a profile or a replicated user.
    ''' </summary>
    Public Class Historico
        Public Property IDProfessorOriginal As Integer 'Id do Profissional
        Public Property IDProfessorNovo As Integer 'Id do Cenas dos Utilizadores
        Public Property LogInOriginal As String
        Public Property LogInNovo As String
        Public Property PasswordOriginal As String
        Public Property PasswordNova As String
        Public Property Metodo As String 'Identifica o tipo da operação
        Public Property IDUtilizadorOriginal As Integer 'Id Utilizador do Profissional
        Public Property IDUtilizadorNovo As Integer 'Id Utilizador do Cenas dos Utilizadores
        Public Property AplicacaoOrigem As String
        Public Property ListaPerfis As String 'Perfis alocados ao professor (quando replica pessoal não docente faz load dos perfis porque é suposto cada utilizador poder ter mais do que um)
        Public Property NomeProfessor As String
        Public Property EmailProfessor As String
        Public Sub New(ByVal IDProfessorOriginal As Integer, ByVal IDProfessorNovo As Integer, ByVal LogInOriginal As String, ByVal LogInNovo As String,
            ByVal PasswordOriginal As String, ByVal PasswordNova As String, ByVal Metodo As String, ByVal IDUtilizadorOriginal As Integer,
            ByVal IDUtilizadorNovo As Integer, ByVal AplicacaoOrigem As String, ByVal ListaPerfis As String, ByVal NomeProfessor As String, ByVal EmailProfessor As String)
            Me.IDProfessorOriginal = IDProfessorOriginal
            Me.IDProfessorNovo = IDProfessorNovo
            Me.LogInOriginal = LogInOriginal
            Me.LogInNovo = LogInNovo
            Me.PasswordOriginal = PasswordOriginal
            Me.PasswordNova = PasswordNova
            Me.Metodo = Metodo
            Me.IDUtilizadorOriginal = IDUtilizadorOriginal
            Me.IDUtilizadorNovo = IDUtilizadorNovo
            Me.AplicacaoOrigem = AplicacaoOrigem
            Me.ListaPerfis = ListaPerfis
            Me.NomeProfessor = NomeProfessor
            Me.EmailProfessor = EmailProfessor
        End Sub
    End Class

    ''' <summary>
    ''' Holds one users-database user with its login, password and its profile names joined by ";",
    ''' as built by LoadUtilizadoresProfessores.
    ''' </summary>
    Private Class UtilizadorAlunos
        Public Property LogIn As String
        Public Property ID As Integer
        Public Property Password As String
        Public Property Perfis As String 'Lista de perfis pertencentes ao utilizador aplicacao
        Public Sub New(ByVal LogIn As String, ByVal ID As Integer, ByVal Password As String, ByVal Perfis As String)
            Me.LogIn = LogIn
            Me.ID = ID
            Me.Password = Password
            Me.Perfis = Perfis
        End Sub
    End Class

    ''' <summary>
    ''' Container that is serialized at the end of the merge: the full history plus the
    ''' source-database rewrite script.
    ''' </summary>
    Public Class BigDataForMP
        Public Property Historico As List(Of Historico)
        Public Property Query As String
        Public Sub New(ByVal Historico As List(Of Historico), ByVal Query As String)
            Me.Historico = Historico
            Me.Query = Query
        End Sub
    End Class

    ''' <summary>
    ''' Set by the existence probe in MergeUtilizadores and read by CriaBackUps and GeraUpdates, so
    ''' it must be assigned before either runs; the default False skips the calendar table.
    ''' </summary>
    Dim ExisteTabela_PCalendarioReunioesProfissional As Boolean = False
    ''' <summary>
    ''' Resolves teacher keys to users through the link table of the identification database. It
    ''' then loads those users' profiles under the application found by name, one row per profile.
    ''' The rows are grouped per user: login and password come from the first row and the names are
    ''' joined, so rows "A" and "B" for user 7 give "A;B".
    ''' </summary>
    Private Function LoadUtilizadoresProfessores(ByVal lIDProfessores As List(Of Integer), ByVal cnn As String) 'Load de utilizadores dado uma lista de ID's de professores
        Dim LPIDs As DALIDENT.LigacaoUtilizadorProfessorCollection = New DALIDENT.LigacaoUtilizadorProfessorCollection() _
        .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, SubSonic.Comparison.[In], lIDProfessores).Load
        Dim lUtilizadores As IEnumerable(Of Integer) = LPIDs.Select(Function(x) x.Fk_Utilizador).Distinct
        Dim tUtils As DataTable = MilaLia.Core.SQL.Q(cnn, "SELECT distinct PK_Utilizador, login, Password, PerfilDaAplicacao.Nome FROM Utilizador " &
                                                       "join UtilizadorNoPerfil on PK_Utilizador = FK_Utilizador " &
                                                       "join PerfilDaAplicacao on FK_PerfilDaAplicacao = PK_PerfilDaAplicacao " &
                                                       "join Aplicacao on FK_Aplicacao = PK_Aplicacao " &
                                                       "where Aplicacao.Nome = 'InovarAlunos' and PK_Utilizador IN " & DAL.UtilService.BuildIN(lUtilizadores, ""))
        Dim lUserAlunos As New List(Of UtilizadorAlunos)
        Dim lIdsUtilizador As List(Of Integer) = tUtils.Distinct("PK_Utilizador")
        For Each idUser As Integer In lIdsUtilizador
            ' All rows of one user differ only in profile name, so the first row is enough for
            ' login and password.
            Dim results As DataRow() = tUtils.Select("PK_Utilizador = " & idUser)
            Dim LogIn As String = results(0).Try(Of String)("login", "")
            Dim Password As String = results(0).Try(Of String)("Password", "")
            Dim perfis As List(Of String) = results.Distinct(Of String)("Nome")
            lUserAlunos.Add(New UtilizadorAlunos(LogIn, idUser, Password, String.Join(";", perfis)))
        Next
        Return lUserAlunos

    End Function

    'VERIFICA Se existe o log, se não existir cria log
    Private Sub CheckTabelaDLogExiste()
        ' Probes D_Log with a simple select; any exception is taken to mean the table is missing,
        ' and it is then created through the source provider.
        Try
            MilaLia.Core.SQL.X(cnnP, "SELECT PK_Log FROM D_Log WHERE (PK_Log = 2)")
        Catch ex As Exception
            Actualizacoes_Funcoes.CriaTabela("D_Log", "SubSonicProvider", True)
        End Try
    End Sub


End Class
