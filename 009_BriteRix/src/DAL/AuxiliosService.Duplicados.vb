Imports System.Collections.Generic
Imports System.Web
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Web.HttpContext
Imports SubSonic
Imports SubSonic.Utilities
Namespace DAL
Partial Public Class AuxiliosService

#Region " Private Members "
#End Region

    ''' <summary>
    ''' Returns one table in two parts. The first rows are the logins held by more than one user,
    ''' with Repeticoes holding that count. Then come logins that equal another user's login once
    ''' leading or trailing spaces are trimmed; each has Repeticoes -1, and LoginsComEspacos holds
    ''' the other matching login. The empty VARCHAR(255) column gives those later rows a place for
    ''' that second login.
    ''' </summary>
    Public Function GetUtilizadoresDuplicados() As DataTable
        Dim SQL As String = "SELECT Login, COUNT(Login) AS Repeticoes, CAST('' AS VARCHAR(255)) AS LoginsComEspacos FROM Utilizador " & _
            "GROUP BY Login " & _
            "HAVING (COUNT(Login) > 1) "

        ' The user tables are all read through the ConexaoUtilizadores app setting in this file,
        ' while professor links and professors go through cnnIdent and turns through cnn.
        Dim cnnU As String = System.Configuration.ConfigurationManager.AppSettings("ConexaoUtilizadores")

        Dim objUtilService As New UtilService
        Dim DS As DataSet
        Dim DT As New DataTable
        Dim ListaLoginsDuplicados As List(Of String)

        Try

            DS = objUtilService.GetDataSet(cnnU, SQL)

            DT = DS.Tables(0)
            ListaLoginsDuplicados = New List(Of String)
            ' Seeds the list of logins already reported, so the space checks add no second row for
            ' a login already counted above.
            ListaLoginsDuplicados = DT.Distinct(Of String)("Login").ToList


            'PROCURAR LOGINS COM ESPAÇOS
            SQL = "select * from utilizador AS U where (login in (select  ltrim(login) from utilizador where pk_utilizador <> u.PK_Utilizador))"
            ' Selects users whose login equals another user's login after LTRIM, so a match means
            ' some other user holds the same login with leading spaces.
            DS = objUtilService.GetDataSet(cnnU, SQL)

            Dim R2 As DataRow
            Dim DS2 As DataSet
            Dim R3 As DataRow

            With DS.Tables(0)
                For Each R2 In .Rows
                    ' With the login between wildcards, LIKE finds every other user whose login
                    ' contains it; for example, "ana" also matches " ana" and "mariana". Quote
                    ' characters are removed from the login, not doubled, so a login with an
                    ' apostrophe is searched without it.
                    SQL = "select * from utilizador where (login like '%" & Replace(R2.Item("Login"), "'", "") & "%') AND (PK_Utilizador <> " & R2.Try("PK_Utilizador", 0) & ")"
                    DS2 = objUtilService.GetDataSet(cnnU, SQL)
                    With DS2.Tables(0)
                        For Each R3 In .Rows
                            ' Only the first match for a login adds a row. The login then joins
                            ' the list, so later matches and the trailing-space pass skip it.
                            If ListaLoginsDuplicados.Contains(R2.Try("Login", "")) Then
                            Else
                                ' Values in column order: the login, -1 to mark a space match
                                ' rather than a count, and the other user's login.
                                DT.Rows.Add(R2.Try("Login", ""), -1, R3.Try("Login"))
                                ListaLoginsDuplicados.Add(R2.Try("Login", ""))
                            End If
                        Next
                    End With
                    DT.AcceptChanges()
                Next
            End With

            'PROCURAR LOGINS COM ESPAÇOS NO FIM
            SQL = "select * from utilizador AS U where (login in (select  rtrim(login) from utilizador where pk_utilizador <> u.PK_Utilizador))"
            ' The same pass as above, using RTRIM to find logins that differ only by trailing
            ' spaces.
            DS = objUtilService.GetDataSet(cnnU, SQL)

            With DS.Tables(0)
                For Each R2 In .Rows
                    SQL = "select * from utilizador where (login like '%" & Replace(R2.Item("Login"), "'", "") & "%') AND (PK_Utilizador <> " & R2.Try("PK_Utilizador", 0) & ")"
                    DS2 = objUtilService.GetDataSet(cnnU, SQL)
                    With DS2.Tables(0)
                        For Each R3 In .Rows
                            If ListaLoginsDuplicados.Contains(R2.Try("Login", "")) Then
                            Else
                                DT.Rows.Add(R2.Try("Login", ""), -1, R3.Try("Login"))
                                ListaLoginsDuplicados.Add(R2.Try("Login", ""))
                            End If
                        Next
                    End With
                    DT.AcceptChanges()
                Next
            End With


            Return DT

        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' The order is: snapshot the affected rows, clean each login, then correct duplicated
    ''' professors. The snapshot copies every user of the listed logins that is still duplicated,
    ''' with its profiles and applications, into a new table named from the current time.
    ''' </summary>
    Public Sub DeleteUtilizadoresDuplicados(ByVal ListaLogins As List(Of String), ByVal DiaAtualizacao As DateTime)
        Dim SQL As String = ""

        Dim cnnU As String = System.Configuration.ConfigurationManager.AppSettings("ConexaoUtilizadores")

        Dim objUtilService As New UtilService

        SQL = "SELECT Utilizador.*, UtilizadorNoPerfil.PK_UtilizadorNoPerfil,UtilizadorNoPerfil.FK_Utilizador,UtilizadorNoPerfil.FK_PerfilDaAplicacao,PerfilDaAplicacao.*, Aplicacao.PK_Aplicacao,Aplicacao.Nome AS NomeAplicacao "
        ' No zero padding: at 9:05:07 the name is TMP_AuxilioProfissional_9_5_7, so two calls
        ' within the same second produce the same name.
        SQL &= "INTO TMP_AuxilioProfissional_" & System.DateTime.Now.Hour & "_" & System.DateTime.Now.Minute & "_" & System.DateTime.Now.Second & " "
        SQL &= "FROM Utilizador left JOIN "
        SQL &= "UtilizadorNoPerfil ON Utilizador.PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador left JOIN "
        SQL &= "PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao left JOIN "
        SQL &= "Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
        SQL &= "WHERE (Utilizador.Login in (SELECT Login "
        SQL &= "FROM Utilizador "
        SQL &= "GROUP BY Login "
        ' A login is copied only if it is in ListaLogins and is still held by more than one user.
        ' The IN list comes from UtilService.BuildIN over ListaLogins.
        SQL &= "HAVING (COUNT(Login) > 1))) AND (Login IN " & UtilService.BuildIN(ListaLogins) & ") "

        UtilService.ExecuteSQL(cnnU, SQL)

        For i As Integer = 0 To ListaLogins.Count - 1
            VerificaUtilizador(ListaLogins.Item(i), cnnU)
        Next

        CorrigeDocentesDuplicados(DiaAtualizacao)

    End Sub

    ''' <summary>
    ''' For one login, rows come one per user-and-profile pair, highest PK_Utilizador first. Rows
    ''' with no professor link or no profile lead to deleting that user. The rest go to
    ''' VerificaProfessor. Afterwards only the lowest-numbered assignment of the 'Pessoal Docente'
    ''' profile in the named application is kept.
    ''' </summary>
    Private Sub VerificaUtilizador(ByVal Login As String, ByVal cnnU As String)
        Dim objUtilService As New UtilService
        Dim SQL As String = ""
        SQL = "SELECT Utilizador.*, PK_UtilizadorNoPerfil "
        SQL &= "FROM Utilizador left JOIN UtilizadorNoPerfil ON Utilizador.PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador left JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao left JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao  "
        SQL &= "WHERE (Utilizador.Login = '" & Replace(Login, "'", "''") & "') "
        SQL &= "ORDER BY Utilizador.PK_Utilizador DESC"

        Dim DS As DataSet = objUtilService.GetDataSet(cnnU, SQL)
        Dim i As Integer = 1

        Dim Actuou As Boolean = False

        For Each R As DataRow In DS.Tables(0).Rows
            ' The last row is skipped unless the most recent VerificaProfessor call returned True.
            ' Actuou holds only that latest result, because each call overwrites it. Example:
            ' three rows whose first two users had no professor link are both deleted, Actuou
            ' stays False, and the third, oldest user is kept.
            If i = DS.Tables(0).Rows.Count Then
                If Actuou = False Then
                    Exit For
                End If
            End If
            Dim PKUtilizador As Integer = R.Item("PK_Utilizador")
            Dim PKUtilizadorPerfil As Integer = 0
            If (R.Item("PK_UtilizadorNoPerfil") Is DBNull.Value) = False Then
                PKUtilizadorPerfil = R.Item("PK_UtilizadorNoPerfil")
            End If

            SQL = "SELECT PK_LigacaoUtilizadorProfessor, FK_Utilizador, FK_Professor FROM D_LigacaoUtilizadorProfessor WHERE (FK_Utilizador = " & PKUtilizador & ") ORDER BY FK_Professor DESC"
            ' The user's professor links are read through cnnIdent, highest FK_Professor first,
            ' which is the order VerificaProfessor walks them.
            Dim DSI As DataSet = objUtilService.GetDataSet(cnnIdent, SQL)

            ' The user is deleted with all its profile assignments if it has no professor link, or
            ' if this row has no profile.
            If DSI.Tables(0).Rows.Count = 0 OrElse PKUtilizadorPerfil = 0 Then
                ApagaUtilizador(PKUtilizador, cnnU)
            Else
                Actuou = VerificaProfessor(DSI, PKUtilizadorPerfil, cnnU)
            End If
            i += 1
        Next

        SQL = "SELECT PK_UtilizadorNoPerfil "
        SQL &= "FROM Utilizador left JOIN UtilizadorNoPerfil ON Utilizador.PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador left JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao left JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
        SQL &= "WHERE (Utilizador.Login = '" & Replace(Login, "'", "''") & "') and  (perfildaaplicacao.nome = 'Pessoal Docente') AND (aplicacao.nome = 'InovarAlunos') "
        SQL &= "ORDER BY PK_UtilizadorNoPerfil DESC "

        DS = objUtilService.GetDataSet(cnnU, SQL)

        i = 1

        For Each R As DataRow In DS.Tables(0).Rows
            ' i only grows when a row is deleted, so every row but the last read is removed. With
            ' three assignments, the first two are deleted and the lowest PK_UtilizadorNoPerfil is
            ' kept; a single assignment is never deleted.
            If i <> DS.Tables(0).Rows.Count Then
                SQL = "DELETE FROM UtilizadorNoPerfil WHERE (PK_UtilizadorNoPerfil = " & R.Item("PK_UtilizadorNoPerfil") & ") "
                UtilService.ExecuteSQL(cnnU, SQL)
                i += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Profile assignments are deleted before the user row, so no assignment is left pointing at a
    ''' removed user.
    ''' </summary>
    Private Sub ApagaUtilizador(ByVal PKUtilizador As Integer, ByVal cnnU As String)

        Dim SQL As String = "DELETE FROM UtilizadorNoPerfil WHERE (FK_Utilizador = " & PKUtilizador & ") "
        UtilService.ExecuteSQL(cnnU, SQL)

        SQL = "DELETE FROM Utilizador WHERE (PK_Utilizador = " & PKUtilizador & ") "
        UtilService.ExecuteSQL(cnnU, SQL)

    End Sub

    ''' <summary>
    ''' Walks the user's professor links in the given order. With a single link it returns True at
    ''' once, checking nothing. Otherwise each link but the last is checked: a professor with no row
    ''' in M_ProfessorTurno has the link detached, is marked Apagado, and the profile assignment is
    ''' deleted; a professor with turns sets the flag. The last link is never changed, and the flag
    ''' is returned when it is reached. Example: links to professors 9 and 4 check only 9, and
    ''' return True only if 9 has a turn.
    ''' </summary>
    Private Function VerificaProfessor(ByVal DS As DataSet, ByVal PKUtilizadorPerfil As Integer, ByVal cnnU As String) As Boolean

        Dim SQL As String = ""

        Dim i As Integer = 1

        Dim ProcurouLigacaoAProfessor As Boolean = False

        Dim objUtilService As New UtilService

        For Each R As DataRow In DS.Tables(0).Rows
            If i = DS.Tables(0).Rows.Count Then
                If i = 1 Then
                    Return True
                Else
                    'RESTANTES UTILIZADORES
                    Return ProcurouLigacaoAProfessor
                End If
            End If
            'PODE SER O ÚLTIMO... MAS TEM RELAÇÃO COM PROFESSOR
            Dim PKUtilizador As Integer = R.Item("FK_Utilizador")
            Dim FKProfessor As Integer = R.Item("FK_Professor")
            Dim PKLigacaoUtilizadorProfessor As Integer = R.Item("PK_LigacaoUtilizadorProfessor")

            'VER SE TEM TURMA
            SQL = "SELECT PK_ProfessorTurno FROM M_ProfessorTurno WHERE (FK_Professor = " & FKProfessor & ") GROUP BY PK_ProfessorTurno "
            Dim DS3 As DataSet = objUtilService.GetDataSet(cnn, SQL)

            'O PROFESSOR NÃO TEM TURMA, É APAGADO
            If DS3.Tables(0).Rows.Count = 0 Then
                ' Negating both keys, for example user 15 and professor 9 becoming -15 and -9,
                ' detaches the link while the original ids stay readable from the absolute values.
                SQL = "UPDATE D_LigacaoUtilizadorProfessor SET FK_Utilizador = " & -1 * PKUtilizador & ", FK_Professor = " & -1 * FKProfessor & " WHERE (PK_LigacaoUtilizadorProfessor = " & PKLigacaoUtilizadorProfessor & ")"
                UtilService.ExecuteSQL(cnnIdent, SQL)

                SQL = "UPDATE D_Professor SET Apagado = 1, ModifiedOn = GETDATE(), ModifiedBy = 'AUXILIO PROFISSIONAL UTILIZADORES' WHERE (PK_Professor = " & FKProfessor & ") "
                UtilService.ExecuteSQL(cnnIdent, SQL)

                ' The same PKUtilizadorPerfil is used on every pass, so a later pass deletes a row
                ' already deleted.
                SQL = "DELETE FROM UtilizadorNoPerfil WHERE (PK_UtilizadorNoPerfil = " & PKUtilizadorPerfil & ") "
                UtilService.ExecuteSQL(cnnU, SQL)

            Else
                'PROCURA LIGAÇÃO A OUTRO UTILIZADOR
                ProcurouLigacaoAProfessor = True
            End If
            i += 1
        Next

        Return ProcurouLigacaoAProfessor

    End Function

    ''' <summary>
    ''' Builds a yyyyMMdd string by hand; for example, month 3 and day 5 give "03" and "05" at the
    ''' end. SQL Server reads that form the same way whatever its language setting.
    ''' </summary>
    Private Sub CorrigeDocentesDuplicados(ByVal DiaAtualizacao As DateTime)
        Dim SQL As String = ""
        Dim objUtilService = New UtilService

        Dim Ano As Integer = DiaAtualizacao.Year
        Dim Mes As Integer = DiaAtualizacao.Month
        Dim Dia As Integer = DiaAtualizacao.Day

        Dim DataTrabalhada As String = Ano & If(Mes < 10, "0", "") & Mes & If(Dia < 10, "0", "") & Dia

        ' Groups professors that are not deleted and were created on or after that day by name and
        ' taxpayer number, keeping groups with more than one record.
        SQL = "SELECT Nome, NumeroContribuinte "
        SQL &= "FROM D_Professor "
        SQL &= "where (CreatedOn >= '" & DataTrabalhada & "') and (Apagado = 0) "
        SQL &= "group by nome, NumeroContribuinte "
        SQL &= "having count(nome)>1 "
        SQL &= "order by nome "

        Dim DS As DataSet = objUtilService.GetDataSet(cnnIdent, SQL)

        For Each R As DataRow In DS.Tables(0).Rows
            VerificaProfessorDuplicado(R.Item("Nome"), R.Item("NumeroContribuinte"))
        Next

    End Sub

    ''' <summary>
    ''' Loads all records with that name and number, whatever their creation date or Apagado flag.
    ''' Each one with no turn in M_ProfessorTurno has every link to it detached and is marked
    ''' deleted; records with turns stay. If all of them have turns, nothing changes.
    ''' </summary>
    Private Sub VerificaProfessorDuplicado(ByVal nome As String, ByVal NIF As String)
        Dim SQL As String = ""
        Dim objUtilService As New UtilService
        Dim DS As DataSet
        Dim DS3 As DataSet
        Dim FKProfessor As Integer
        SQL = "SELECT * FROM D_Professor WHERE (Nome = '" & Replace(nome, "'", "''") & "') AND (NumeroContribuinte = '" & Replace(NIF, "'", "''") & "') "
        DS = objUtilService.GetDataSet(cnnIdent, SQL)

        For Each R As DataRow In DS.Tables(0).Rows
            FKProfessor = R.Item("PK_Professor")
            'VER SE O PROFESSOR EXISTE EM ALGUM UTILIZADOR DE ALUNOS
            SQL = "SELECT PK_ProfessorTurno FROM M_ProfessorTurno WHERE (FK_Professor = " & FKProfessor & ") GROUP BY PK_ProfessorTurno "
            DS3 = objUtilService.GetDataSet(cnn, SQL)

            'O PROFESSOR NÃO TEM TURMA, É APAGADO
            If DS3.Tables(0).Rows.Count = 0 Then
                ' Unlike VerificaProfessor, this negates only FK_Professor, on every link to that
                ' professor, and leaves FK_Utilizador as it is.
                SQL = "UPDATE D_LigacaoUtilizadorProfessor SET FK_Professor = " & -1 * FKProfessor & " WHERE (FK_Professor = " & FKProfessor & ")"

                UtilService.ExecuteSQL(cnnIdent, SQL)

                SQL = "UPDATE D_Professor SET Apagado = 1, ModifiedOn = GETDATE(), ModifiedBy = 'AUXILIO PROFISSIONAL UTILIZADORES' WHERE (PK_Professor = " & FKProfessor & ") "
                UtilService.ExecuteSQL(cnnIdent, SQL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies into P_Professor (through cnn) each D_Professor record (through cnnIdent) whose
    ''' PK_Professor is not there yet, keeping the same key.
    ''' </summary>
    Public Sub UpdateDocentesEscolasExportamMISI_Winga()
        Dim SQL As String = ""
        Dim objUtilService As New UtilService
        Dim DT2 As New DataTable
        Dim DS2 As DataSet
        Dim ListaPKProfessor As New List(Of Integer)

        'VER OS DOCENTES QUE ESTAO EM INOVARMIS

        SQL = "SELECT PK_Professor FROM P_Professor "
        DT2 = objUtilService.GetDataSet(cnn, SQL).Tables(0)

        ListaPKProfessor = DT2.Distinct(Of Integer)("PK_Professor").ToList
        ' Adding -1 keeps the IN list from being empty when P_Professor has no rows, because NOT
        ' IN () is not valid SQL.
        If ListaPKProfessor.Count = 0 Then
            ListaPKProfessor.Add(-1)
        End If

        'VER OS PROFESSORES EM INOVAR DOCENTES QUE NAO ESTAO EM INOVARMIS

        SQL = "SELECT * FROM D_Professor WHERE (PK_Professor NOT IN " & UtilService.BuildIN(ListaPKProfessor, "") & ") "
        DS2 = objUtilService.GetDataSet(cnnIdent, SQL)

        For Each R2 As DataRow In DS2.Tables(0).Rows
            SQL = "INSERT INTO P_Professor (PK_Professor, Nome, NomeReduzido, NumeroContribuinte, Email, Apagado, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, Telefone, ProfessorExterno, NumeroIdentificacao) "
            ' Quotes are removed from Nome and NomeReduzido but doubled in the other text fields;
            ' a missing Nome becomes ''.
            SQL &= "VALUES (" & R2.Item("PK_Professor") & ", '" & Replace(R2.Try("Nome", ""), "'", "") & "', '" & Replace(R2.Try("NomeReduzido"), "'", "") & "', '" & Replace(R2.Try("NumeroContribuinte", ""), "'", "''") & "', '" & Replace(R2.Try("EMAIL", ""), "'", "''") & "', "
            ' Apagado and ProfessorExterno become 1 whenever Try falls back to its default of
            ' True. FK_Escola is always 1, and both timestamps are set to the server's current
            ' time.
            SQL &= "" & If(R2.Try("Apagado", True), 1, 0) & ", 1, GETDATE(), 'AUXILIO INOVAR DOCENTES WINGA', GETDATE(), 'AUXILIO INOVAR DOCENTES WINGA', '" & Replace(R2.Try("Telefone", ""), "'", "''") & "', " & If(R2.Try("ProfessorExternoEscola", True), 1, 0) & ", '" & Replace(R2.Try("NumID", ""), "'", "''") & "')"
            UtilService.ExecuteSQL(cnn, SQL)
        Next
    End Sub

End Class
End Namespace
