' Keeps active, non-deleted staff records (Pessoal) in step with accounts and profile assignments
' in the users database. CheckUtilizadoresJaCriados gives accounts to staff who have none.
' UnifyUtilizadoresPessoalAlunos merges a teacher's staff account into the account already used in
' the InovarAlunos application. DeletePerfisUtilizadoresDuplicados trims repeated profile rows.
' AtualizaUtilizadores first zeroes staff links to accounts that no longer exist, so a later
' CheckUtilizadoresJaCriados run, which selects only Fk_TabelaUtilizadores = 0, picks those people
' up again. GetListaPKMeusFuncionariosDocentes is a separate lookup of staff keys by responsible
' employee.
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALIDENT
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports Newtonsoft.Json
Imports TalroZo.GLOBAL_
Imports System.Web.Security

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' Handles only active, non-deleted staff with no linked account. For teachers it looks for
        ''' an existing account in order: professor link by NIF, membership login equal to the CF,
        ''' then a single Professor record with that NIF. Non-teachers never take part in that
        ''' search.
        ''' </summary>
        Public Sub CheckUtilizadoresJaCriados(LogUtilizadorIP As String)
            Dim SqlTexto As String = ""

            ' Cleared at the start so entries from an earlier call don't carry into this run.
            _ConflitosUtilizador.Clear()

            ' The application and profile keys are looked up once, before the loop, and passed
            ' unchanged to every SavePessoalComoUtilizador call.
            Dim PK_GestPessoalAcores As Integer = getPKDaAplicacao("GestPessoalAcores")
            Dim PK_InovarAlunos As Integer = getPKDaAplicacao("InovarAlunos")

            Dim IDPerfilAplicaoPessoalDocente As Integer = getPKPerfilDaAplicacao(PK_GestPessoalAcores, "Docente")
            Dim IDPerfilAplicaoPessoalNaoDocente As Integer = getPKPerfilDaAplicacao(PK_GestPessoalAcores, "Não Docente")
            Dim IDPerfilDocenteInovarAlunos As Integer = getPKPerfilDaAplicacao(PK_InovarAlunos, "Pessoal Docente")

            Dim dsPessoal As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.CF, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.Vinculo, DALPESSOAL.Pessoal.Columns.Email).
                From(DALPESSOAL.Pessoal.Schema).
                Where(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsEqualTo(0).
                ExecuteDataSet()

            Dim UtilService As New EnsinoBasico.DocenteService

            For Each row As DataRow In dsPessoal.Tables(0).Rows
                Dim CF As Integer = 0
                Dim docente As Boolean = False
                Dim Fk_Vinculo As Integer = 0
                Dim PKPessoal As Integer = 0
                Dim IDUtil As Integer = 0
                ' A null CF or Vinculo stays 0, which makes the check below skip the row.
                If (Not row("CF") Is DBNull.Value) Then CF = CInt(row("CF"))
                If (Not row("Vinculo") Is DBNull.Value) Then Fk_Vinculo = CInt(row("Vinculo"))
                Dim Email As String = Data.DataRows.Try(Of String)(row, "Email", "")

                ' Rows with no tax number or no bond are skipped. For example, a null Vinculo
                ' becomes 0 and the person gets no account on this pass.
                If (CF = 0) Or (Fk_Vinculo = 0) Then
                    Continue For
                End If
                ' Only an exact "S" after trimming counts as a teacher. "s" or "Sim" is treated as
                ' non-teaching staff.
                docente = (Trim(Data.DataRows.Try(Of String)(row, "Docente", "")) = "S")

                If (docente) Then
                    Dim existeUtil As MembershipUser
                    Dim IDUtilVinculo As Integer

                    IDUtilVinculo = GetIDUtilizadorProfessorDoIdent(CF)

                    ' Fallback lookup: a membership login named after the CF as text. Any failure,
                    ' including a key that won't convert to Integer, is swallowed and leaves
                    ' IDUtilVinculo at 0.
                    If (IDUtilVinculo = 0) Then
                        Try
                            existeUtil = Membership.GetUser(CStr(CF))
                            If existeUtil IsNot Nothing Then
                                IDUtilVinculo = existeUtil.ProviderUserKey
                            End If
                        Catch ex2 As Exception
                        End Try
                    End If

                    If (IDUtilVinculo = 0) Then
                        Dim ProfessorList As New ProfessorCollection()

                        ProfessorList = ProfessorList.Where(Professor.Columns.NumeroContribuinte, CF).Load()

                        ' An account is linked to a Professor only when exactly one professor has
                        ' this NIF. With zero or several matches the account is created without a
                        ' professor link.
                        If ProfessorList.Count = 1 Then
                            IDUtilVinculo = SavePessoalComoUtilizador(IDPerfilDocenteInovarAlunos, IDPerfilAplicaoPessoalDocente, IDPerfilAplicaoPessoalNaoDocente, CF, True, CInt(row("Pk_Pessoal")), True, 0, Email, LogUtilizadorIP)

                            'apaga eventuais ligações existentes
                            UtilService.ApagaLigacaoPeloUtilizadorOuProfessor(ProfessorList.First.Pk_Professor, IDUtilVinculo)

                            Dim lUtilProf As New LigacaoUtilizadorProfessor
                            lUtilProf.Fk_Professor = ProfessorList.First.Pk_Professor
                            lUtilProf.Fk_Utilizador = IDUtilVinculo
                            lUtilProf.Save("PessoalService.CheckUtilizadoresJaCriados")
                        Else
                            SavePessoalComoUtilizador(IDPerfilDocenteInovarAlunos, IDPerfilAplicaoPessoalDocente, IDPerfilAplicaoPessoalNaoDocente, CF, True, Data.DataRows.Try(row, "Pk_Pessoal", 0), True, 0, Email, LogUtilizadorIP)
                        End If
                    Else
                        ' When an existing account was found, its ID is passed in the eighth
                        ' argument instead of 0, and the fifth argument is False instead of True.
                        SavePessoalComoUtilizador(IDPerfilDocenteInovarAlunos, IDPerfilAplicaoPessoalDocente, IDPerfilAplicaoPessoalNaoDocente, CF, False, Data.DataRows.Try(row, "Pk_Pessoal", 0), True, IDUtilVinculo, Email, LogUtilizadorIP)
                    End If

                    IDUtil = IDUtilVinculo
                Else
                    ' Non-teachers go straight to SavePessoalComoUtilizador with the seventh
                    ' argument False and no search for an existing account.
                    IDUtil = SavePessoalComoUtilizador(IDPerfilDocenteInovarAlunos, IDPerfilAplicaoPessoalDocente, IDPerfilAplicaoPessoalNaoDocente, CF, True, Data.DataRows.Try(row, "Pk_Pessoal", 0), False, 0, Email, LogUtilizadorIP)
                End If

            Next row
        End Sub

        ''' <summary>
        ''' For active staff already linked to an account: if that account has no InovarAlunos
        ''' profile, and the person is a teacher whose Professor record is linked to a different
        ''' account that has one, the staff account's profile rows move to that account. The staff
        ''' account is then deleted, the staff record repointed and the change logged.
        ''' </summary>
        Public Sub UnifyUtilizadoresPessoalAlunos(LogUtilizadorIP As String)
            Dim Util As New GLOBAL_.UtilService
            Dim TabService As New TabelasGeraisService


            Dim SqlTexto As String = ""
            Dim PK_InovarAlunos As Integer = getPKDaAplicacao("InovarAlunos")


            Dim dsPessoal As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.CF, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).
                From(DALPESSOAL.Pessoal.Schema).
                Where(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsNotEqualTo(0).
                ExecuteDataSet()

            'nota: pode haver casos em que o docente faz parte da pessoal e da total
            For Each row As DataRow In dsPessoal.Tables(0).Rows
                Dim PKPessoal As Integer = Util.TryGetValue(row("PK_Pessoal"), 0)
                Dim CF As Integer = Util.TryGetValue(row("CF"), 0)

                Dim IDUtil As Integer = Util.TryGetValue(row("Fk_TabelaUtilizadores"), 0)
                Dim NomeUtil As String = Util.TryGetValue(row("Nome"), "")

                'Se já estiver associado a um perfil da aplicação de alunos, avança para o próximo registo
                If CheckUtilizadorDaAplicacao(IDUtil, PK_InovarAlunos) Then
                    Continue For
                End If

                ' A missing CF or PK leaves nothing to match on, so the row is skipped.
                If (CF = 0) OrElse (PKPessoal = 0) Then
                    'não pode fazer a ligação
                    Continue For
                End If
                Dim docente As Boolean = (Trim(Data.DataRows.Try(Of String)(row, "Docente", "")) = "S")
                Dim IDUtilAlunos As Integer = 0
                ' Only teachers can get a non-zero IDUtilAlunos. Non-teachers either leave here on
                ' a blank name or fall through with 0, so no merge ever happens for them.
                If docente Then
                    IDUtilAlunos = GetIDUtilizadorProfessorDoIdent(CF)
                Else
                    If (Trim(NomeUtil) = "") Then Continue For
                End If

                If IDUtilAlunos <> 0 Then
                    'Verifica se já foi associado a um perfil da aplicação de Alunos
                    If CheckUtilizadorDaAplicacao(IDUtilAlunos, PK_InovarAlunos) Then
                        'muda o registo de pessoal para ficar associado ao util de alunos
                        'a seguir apaga o utilizador    

                        SqlTexto = "UPDATE UtilizadorNoPerfil SET FK_Utilizador = @IDUtilAlunos WHERE (FK_Utilizador = @PKUtilPessoal)"
                        ' The profile rows must be moved before the account is deleted. Otherwise
                        ' the staff user's profile assignments would be lost along with it. The
                        ' two statements are separate calls.
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("IDUtilAlunos", IDUtilAlunos), SQL.Parameter("PKUtilPessoal", IDUtil))
                        SqlTexto = "DELETE FROM Utilizador WHERE (PK_Utilizador = @PKUtilPessoal)"
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("PKUtilPessoal", IDUtil))

                        ' The record is loaded by PK. IsNew means no row was found, and then
                        ' nothing is saved.
                        Dim NewPessoal As New DALPESSOAL.Pessoal(PKPessoal)
                        NewPessoal.Fk_TabelaUtilizadores = IDUtilAlunos
                        If Not NewPessoal.IsNew Then NewPessoal.Save(LogUtilizadorIP)

                        ' For example, IDUtil 12 and IDUtilAlunos 40 log "Atualizou
                        ' PKUtilizadorPessoal:12 » PKUtilizadorAluno:40".
                        Dim Texto As String = "Atualizou PKUtilizadorPessoal:" & IDUtil & " » PKUtilizadorAluno:" & IDUtilAlunos & ""
                        TabService.SaveRegistoLOG(Date.Now.Year, "SINCRONIZACAO UTILIZADORES - UnifyUtilizadoresPessoalAlunos", Texto, Nothing, LogUtilizadorIP)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' In the GestPessoalAcores and InovarContabilidade applications, finds each user assigned
        ''' to the same profile more than once. Only the row with the lowest PK_UtilizadorNoPerfil
        ''' is kept. Example: user 5 in profile 3 with rows 10, 14 and 21 gives TotalRegistos 3 and
        ''' PKManter 10, and rows 14 and 21 are deleted.
        ''' </summary>
        Public Sub DeletePerfisUtilizadoresDuplicados()
            Dim Util As New GLOBAL_.UtilService

            Dim SqlTexto As String = ""
            ' The two integer keys are joined into an IN list such as "(3, 7)" and concatenated
            ' into the SQL text.
            Dim AppsFilter As String = "(" & getPKDaAplicacao("GestPessoalAcores") & ", " & getPKDaAplicacao("InovarContabilidade") & ")"
            SqlTexto = "SELECT UtilizadorNoPerfil.FK_Utilizador, COUNT(UtilizadorNoPerfil.FK_PerfilDaAplicacao) AS TotalRegistos, UtilizadorNoPerfil.FK_PerfilDaAplicacao, MIN(UtilizadorNoPerfil.PK_UtilizadorNoPerfil) AS PKManter "
            SqlTexto &= "FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao "
            SqlTexto &= "WHERE (PerfilDaAplicacao.FK_Aplicacao IN " & AppsFilter & " ) "
            SqlTexto &= "GROUP BY UtilizadorNoPerfil.FK_Utilizador, UtilizadorNoPerfil.FK_PerfilDaAplicacao "
            ' Pairs with a single row are left out, so the delete loop only sees real duplicates.
            SqlTexto &= "HAVING (COUNT(UtilizadorNoPerfil.FK_PerfilDaAplicacao) > 1) "
            Dim UsersDuplicados As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.EmptyParam)
            Dim PKManter As Integer

            For Each row As DataRow In UsersDuplicados.Rows
                PKManter = Util.TryGetValue(row("PKManter"), 0)

                ' The delete is scoped to the same user and profile, so rows of that user in other
                ' profiles are untouched.
                SqlTexto = "DELETE FROM UtilizadorNoPerfil WHERE (PK_UtilizadorNoPerfil <> @PKManter) AND (FK_Utilizador = @FK_Utilizador) AND (FK_PerfilDaAplicacao = @FK_PerfilDaAplicacao)"
                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("PKManter", PKManter), SQL.Parameter("FK_Utilizador", CInt(row("FK_Utilizador"))), SQL.Parameter("FK_PerfilDaAplicacao", CInt(row("FK_PerfilDaAplicacao"))))
            Next
        End Sub

        ''' <summary>
        ''' Returns the Fk_Utilizador linked to a Professor with this NIF. It returns 0 when there
        ''' is no link, the value is null or the query throws. With several links, the first row
        ''' returned is used and no ordering is applied.
        ''' </summary>
        Private Function GetIDUtilizadorProfessorDoIdent(NIF As Integer) As Integer
            Dim dsPesq As DataSet
            Try
                dsPesq = DALIDENT.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).
                    From(Professor.Schema).
                    InnerJoin(LigacaoUtilizadorProfessor.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn).
                    Where(Professor.Columns.NumeroContribuinte).IsEqualTo(NIF).
                    ExecuteDataSet()

                If dsPesq.Tables(0).Rows.Count <> 0 Then
                    If Not dsPesq.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                        Return CInt(dsPesq.Tables(0).Rows(0).Item(0))
                    End If
                End If
            Catch ex As Exception
                Return 0
            End Try

            Return 0
        End Function

        ''' <summary>
        ''' Runs three stages in order: clear dangling account links, collect users who already hold
        ''' either GestPessoalAcores staff profile, then, for each active linked staff record,
        ''' refresh the account name and insert the missing profile.
        ''' </summary>
        Public Sub AtualizaUtilizadores(LogUtilizadorIP As String)
            Dim SqlTexto As String = ""
            Dim Util As New UtilService

            ' This must run first. Records pointing to removed accounts are zeroed, so the query
            ' below (Fk_TabelaUtilizadores not 0) no longer returns them.
            CheckPessoalUtilizadorComFKNaoExistente(LogUtilizadorIP)

            Dim PK_GestPessoalAcores As Integer = getPKDaAplicacao("GestPessoalAcores")
            Dim IDPerfilAplicaoPessoalDocente As Integer = getPKPerfilDaAplicacao(PK_GestPessoalAcores, "Docente")
            Dim IDPerfilAplicaoPessoalNaoDocente As Integer = getPKPerfilDaAplicacao(PK_GestPessoalAcores, "Não Docente")


            SqlTexto = "SELECT UtilizadorNoPerfil.FK_Utilizador "
            SqlTexto &= "FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao "
            SqlTexto &= "WHERE (PerfilDaAplicacao.PK_PerfilDaAplicacao IN (@IDPerfilAplicaoPessoalDocente, @IDPerfilAplicaoPessoalNaoDocente)) "

            Dim dtUtil As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente), SQL.Parameter("IDPerfilAplicaoPessoalNaoDocente", IDPerfilAplicaoPessoalNaoDocente))

            Dim UtilizadoresComPerfisPessoal As New List(Of Integer)

            'Devido a situações que ocorreram os perfis poderão ter sido deletados
            'para evitar que ele deixe de ser editor os perfis são recolocados sempre que forem detetados associados a uma pessoas
            'o IdUtilizador na pessoal tem que ter a referência ao PK do tipo de Utilizador
            UtilizadoresComPerfisPessoal = Data.DataTables.Distinct(dtUtil, "FK_Utilizador").ToList

            Dim dsPessoal As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.Nome).
                From(DALPESSOAL.Pessoal.Schema).
                Where(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsNotEqualTo(0).
                ExecuteDataSet()

            For Each row As DataRow In dsPessoal.Tables(0).Rows
                Dim IDUtil As Integer = Util.TryGetValue(row("Fk_TabelaUtilizadores"), 0)
                ' The name is refreshed for every linked record, including those skipped below.
                SaveNomeUtilizador(IDUtil, Data.DataRows.Try(Of String)(row, "Nome", ""), LogUtilizadorIP)

                ' Holding either staff profile is enough to skip. A teacher who only has the Não
                ' Docente profile is not corrected.
                If UtilizadoresComPerfisPessoal.Contains(IDUtil) Then
                    Continue For
                End If

                ' Insert failures are swallowed, so one bad user doesn't stop the rest of the
                ' loop.
                Try
                    If Trim(Data.DataRows.Try(Of String)(row, "Docente", "")) = "S" Then
                        SqlTexto = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@IDUtil, @IDPerfilAplicaoPessoalDocente, 1)"
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("IDUtil", IDUtil), SQL.Parameter("IDPerfilAplicaoPessoalDocente", IDPerfilAplicaoPessoalDocente))
                    Else
                        SqlTexto = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@IDUtil, @IDPerfilAplicaoPessoalNaoDocente, 1)"
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.Parameter("IDUtil", IDUtil), SQL.Parameter("IDPerfilAplicaoPessoalNaoDocente", IDPerfilAplicaoPessoalNaoDocente))
                    End If
                Catch ex As Exception

                End Try
            Next row
        End Sub

        ''' <summary>
        ''' Loads every PK_Utilizador once, then checks each active linked staff record against that
        ''' table in memory instead of querying per row.
        ''' </summary>
        Private Sub CheckPessoalUtilizadorComFKNaoExistente(LogUtilizadorIP As String)
            Dim SqlTexto As String = ""
            Dim Util As New UtilService

            'Obtem a lista de todos os utilizadores registados
            SqlTexto = "SELECT PK_Utilizador "
            SqlTexto &= "FROM Utilizador "
            Dim dtUtil As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), SqlTexto, SQL.EmptyParam)

            Dim dsPessoal As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores, DALPESSOAL.Pessoal.Columns.Pk_Pessoal).
                From(DALPESSOAL.Pessoal.Schema).
                Where(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
                And(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsNotEqualTo(0).
                ExecuteDataSet()

            For Each row As DataRow In dsPessoal.Tables(0).Rows
                Dim IDPessoal As Integer = Util.TryGetValue(row("PK_Pessoal"), 0)
                Dim IDUtil As Integer = Util.TryGetValue(row("Fk_TabelaUtilizadores"), 0)

                'Procura o utilizador
                Dim rows() As DataRow = dtUtil.Select("PK_Utilizador = " & IDUtil & "")
                Dim totalEncontrados As Integer = rows.Length

                'Se não encontrar, coloca o campo utilizador a zero no registo da pessoal
                'Isto para evitar as inconsistencias. Ao correr novamente o processo dos utilizadores depois, será criado um novo utilizador.
                If totalEncontrados = 0 Then
                    Dim ItemPessoal As New DALPESSOAL.Pessoal(IDPessoal)
                    ' The IsNew guard skips saving when the staff row couldn't be loaded.
                    If Not ItemPessoal.IsNew Then
                        ItemPessoal.Fk_TabelaUtilizadores = 0
                        ItemPessoal.Save(LogUtilizadorIP)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The responsible-employee column used depends on the flag: Fk_FuncionarioResponsavelVenc
        ''' when true, Id_FuncResponsavel when false. Deleted records are excluded, but inactive
        ''' ones are not filtered out. The keys come back ordered by name, and the list is empty
        ''' when nothing matches.
        ''' </summary>
        Public Function GetListaPKMeusFuncionariosDocentes(IDFuncResponsavel As Integer, UsaGestaoProcessosVencimentos As Boolean) As List(Of Integer)
            Dim dsPessoal As New DataSet

            If UsaGestaoProcessosVencimentos Then
                dsPessoal = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.CF).
                    From(DALPESSOAL.Pessoal.Schema).
                    Where(DALPESSOAL.Pessoal.Columns.Fk_FuncionarioResponsavelVenc).IsEqualTo(IDFuncResponsavel).
                    And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                    OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()
            Else
                dsPessoal = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.CF).
               From(DALPESSOAL.Pessoal.Schema).
               Where(DALPESSOAL.Pessoal.Columns.Id_FuncResponsavel).IsEqualTo(IDFuncResponsavel).
               And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
               OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()
            End If


            Dim listaPks As New List(Of Integer)

            For Each row As DataRow In dsPessoal.Tables(0).Rows
                listaPks.Add(CInt(row("PK_Pessoal")))
            Next

            Return listaPks
        End Function
    End Class
End Namespace
