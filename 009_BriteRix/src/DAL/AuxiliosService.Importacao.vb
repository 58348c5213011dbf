Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports MilaLia.Core

Namespace DAL
Partial Public Class AuxiliosService

    ''' <summary>
    ''' Splits the identification provider's connection string on ";" and returns the first part
    ''' that contains "Data Source=", matched in any case, with that literal text taken out. For
    ''' example, "Data Source=SRV01;Initial Catalog=X" gives "SRV01". When no part matches, the
    ''' result is an empty string.
    ''' </summary>
    Private Function GetServerName() As String

        Dim connectionString = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        Dim SplitString As String() = Split(connectionString, ";")

        For i As Integer = 0 To SplitString.Count - 1
            If InStr(UCase(SplitString(i)), UCase("Data Source=")) <> 0 Then
                Return Replace(SplitString(i), "Data Source=", "")
            End If
        Next

        Return ""
    End Function


    ''' <summary>
    ''' Copies teachers from the identification database into P_Professor. Through InsereProfessor
    ''' and InsereProfessorUtilizador, each new teacher also gets an account with profile 2. On
    ''' success the result is the number inserted followed by "#". On any exception it is that
    ''' count, "#", the message, a line break and the stack trace. For example, three inserts and
    ''' then a failure give "3#" followed by the error text.
    ''' </summary>
    Public Function ImportDocentesAlunosParaProfissional(ByVal NIFEscola As String) As String

        Dim SQL As String = ""
        Dim Util As New UtilService
        Dim ErroGeral As String
        Dim Server As String = GetServerName()
        Dim i As Integer = 0
        Dim connectionStringFinal As String = DataService.GetInstance("SubSonicProvider").DefaultConnectionString
        Dim connectionStringFinalIdent As String = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        ' Both variants point at the same server as the identification provider; this first one
        ' uses Windows integrated security.
        Dim connectionStringUtilFinal As String = "Data Source=" & Server & "; Database=UtilizadoresMaisPermissoes; Integrated Security=true;"
        Dim connectionStringUtilFinalOUTROSERVER As String = "Data Source=" & Server & "; Database=UtilizadoresMaisPermissoes; User ID=<utilizador>; password=<palavra-passe>; Integrated Security=false;"

        SQL = "USE master SELECT name FROM sysdatabases WHERE name = 'UtilizadoresMaisPermissoes'"

        ' The probe only tests whether the integrated-security connection works. Any exception
        ' switches every later read of Utilizador to the SQL-login variant.
        Try
            Util.ExecuteSQL(connectionStringUtilFinal, SQL)
        Catch ex As Exception
            connectionStringUtilFinal = connectionStringUtilFinalOUTROSERVER
        End Try

        Try

            SQL = "SELECT D_Professor.PK_Professor, D_Professor.Nome, D_Professor.NomeReduzido, D_Professor.NumeroContribuinte, D_Professor.Email, "
            SQL = SQL & "D_Professor.Telefone, D_Professor.NumID, D_LigacaoUtilizadorProfessor.FK_Utilizador "
            SQL = SQL & "FROM D_Professor LEFT OUTER JOIN "
            SQL = SQL & "D_LigacaoUtilizadorProfessor ON D_Professor.PK_Professor = D_LigacaoUtilizadorProfessor.FK_Professor "
            ' Only teachers that are not deleted and have a non-empty NumeroContribuinte are read.
            ' The left join keeps teachers with no linked user, and their FK_Utilizador is then
            ' null. A teacher with several links comes back once per link. Once the first of those
            ' rows is inserted, the NIF check skips the rest.
            SQL = SQL & "WHERE (Apagado = 0) AND (NOT NumeroContribuinte IS NULL) AND (NumeroContribuinte <> '') ORDER BY Nome"

            Dim DS As DataSet = Util.GetDataSet(connectionStringFinalIdent, SQL)

            For Each DR As DataRow In DS.Tables(0).Rows

                ' Quotes in the names become spaces because Nome and NomeR are placed in the
                ' INSERT text without doubling. In Email the quotes are dropped.
                Dim Nome As String = Replace(DR.Try(Of String)("Nome", ""), "'", " ")
                Dim NIF As String = DR.Try(Of String)("NumeroContribuinte", "")

                ' Only teachers whose NIF is not yet in P_Professor are inserted, so i counts
                ' inserts, not rows read.
                If VerificaDocenteJaExiste(NIFEscola, NIF, Nome, connectionStringFinal) = False Then

                    Dim NomeR As String = Replace(DR.Try("NomeReduzido"), "'", " ")
                    Dim Email As String = Replace(DR.Try(Of String)("Email", ""), "'", "")
                    Dim Telefone As String = DR.Try(Of String)("Telefone", "")
                    Dim BI As String = DR.Try(Of String)("NumID", "")
                    ' A null link becomes 0. That finds no student-system user later, so the login
                    ' falls back to NumID and the password to the NIF.
                    Dim FKUtilizadorAlunos As Integer = DR.Try("FK_Utilizador", 0)

                    InsereProfessor(connectionStringFinal, connectionStringUtilFinal, connectionStringFinalIdent, DR.Try(Of Integer)("PK_Professor", 0), Nome, NomeR, NIF, Email, Telefone, BI, FKUtilizadorAlunos)

                    i += 1

                End If

            Next

        Catch ex As Exception
            ' Puts the count of teachers inserted before the exception ahead of the "#".
            ErroGeral = i & "#" & ex.Message & vbCrLf & ex.StackTrace.ToString()
            ' Jumps past the success return so the error text is handed back instead.
            GoTo SAI
        End Try

        Return i & "#"
SAI:
        Return ErroGeral
    End Function

    ''' <summary>
    ''' Returns True when P_Professor already has a row with this NIF. When the NIF equals the
    ''' school's own NIFEscola, the name must match as well. For example, if both NIFs are
    ''' "500100200", only a row named exactly like the teacher counts.
    ''' </summary>
    Private Function VerificaDocenteJaExiste(ByVal NIFEscola As String, ByVal NIF As String, ByVal Nome As String, ByVal connectionStringFinal As String) As Boolean

        Dim SQL As String = ""
        Dim Util As New UtilService

        If NIF = NIFEscola Then
            SQL = "SELECT PK_professor FROM P_Professor WHERE (NumeroContribuinte = '" & Replace(NIF, "'", "''") & "') AND (Nome = '" & Replace(Nome, "'", "''") & "') GROUP BY PK_Professor"
        Else
            SQL = "SELECT PK_professor FROM P_Professor WHERE (NumeroContribuinte = '" & Replace(NIF, "'", "''") & "') GROUP BY PK_Professor"
        End If

        Dim DS As DataSet = Util.GetDataSet(connectionStringFinal, SQL)

        If DS.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Inserts the teacher as not deleted, not external and in school 1, then reads back its key
    ''' and hands it to InsereProfessorUtilizador. Date.Now is written as text in the current
    ''' culture and read with style 105 (dd-mm-yyyy), so that culture must write the day first.
    ''' </summary>
    Private Sub InsereProfessor(ByVal connectionStringFinal As String, ByVal connectionStringUtilFinal As String, ByVal connectionStringIdentFinal As String, ByVal IDProfIdent As Integer, ByVal Nome As String, ByVal NomeR As String, ByVal NIF As String, ByVal Email As String, ByVal Telefone As String, ByVal BI As String, ByVal FKUtilizadorAlunos As Integer)

        Dim SQL As String = ""
        Dim Util As New UtilService

        SQL = "INSERT INTO P_Professor ( Nome, NomeReduzido, NumeroContribuinte, Email, Apagado, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, Telefone, NumeroIdentificacao, ProfessorExterno) "
        SQL = SQL & "VALUES ('" & Nome & "', '" & NomeR & "', '" & Replace(NIF, "'", "''") & "', '" & Email & "', 0, 1, CONVERT(DATETIME,'" & Date.Now & "', 105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "', 105), 'INOVAR-MIRETEC', '" & Replace(Telefone, "'", "''") & "', '" & Replace(BI, "'", "''") & "', 0)"

        UtilService.ExecuteSQL(connectionStringFinal, SQL)

        ' MAX gives the highest key among rows with this NIF. That is the row just inserted as
        ' long as new keys are higher than old ones.
        SQL = "SELECT MAX(PK_Professor) FROM P_Professor WHERE (NumeroContribuinte = '" & Replace(NIF, "'", "''") & "')"
        Dim DS As DataSet = Util.GetDataSet(connectionStringFinal, SQL)

        ' An aggregate without GROUP BY returns one row even when nothing matches. Its value is
        ' then null, which the next check catches.
        If DS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        If Not DS.Tables(0).Rows(0)(0) Is DBNull.Value Then
            InsereProfessorUtilizador(connectionStringFinal, connectionStringUtilFinal, connectionStringIdentFinal, DS.Tables(0).Rows(0)(0), IDProfIdent, Nome, BI, NIF, Email, FKUtilizadorAlunos)
        End If

    End Sub

    ''' <summary>
    ''' Creates the RM_Utilizador account for a teacher just added to P_Professor and links it to
    ''' profile 2. Login and password come from the student-system user FKUtilizadorAlunos when
    ''' present, otherwise from BI and CF. The e-mail falls back to a fixed placeholder when blank.
    ''' Nothing is inserted when the teacher already has an account or the login is already taken.
    ''' </summary>
    Private Sub InsereProfessorUtilizador(ByVal connectionStringFinal As String, ByVal connectionStringUtilFinal As String, ByVal connectionStringIdentFinal As String, ByVal IDProfessorProf As Integer, ByVal IDProfIdent As Integer, ByVal NomeProfessor As String, ByVal BI As String, ByVal CF As String, ByVal E_Mail As String, ByVal FKUtilizadorAlunos As Integer)

        Dim SQL As String = ""
        Dim Util As New UtilService
        Dim Login As String = ""
        Dim Pass As String = ""
        Dim Email As String = "no.email@nowhere.com"

        If Trim(E_Mail) <> "" Then
            Email = E_Mail
        End If

        'ir buscar o login e a passe ao utilizador dos alunos
        SQL = "SELECT  Login, Password, Email FROM Utilizador WHERE (PK_Utilizador = " & FKUtilizadorAlunos & ") GROUP BY  Login, Password, Email"

        ' This read uses the users-database connection chosen by the probe in
        ' ImportDocentesAlunosParaProfissional. With key 0 it returns no rows.
        Dim DS As DataSet = Util.GetDataSet(connectionStringUtilFinal, SQL)

        'tem login e pass
        If DS.Tables(0).Rows.Count <> 0 Then

            ' Columns 0 and 1 are Login and Password, in SELECT order, and only the first row is
            ' used.
            If Not DS.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Login = DS.Tables(0).Rows(0)(0)
            End If

            If Not DS.Tables(0).Rows(0)(1) Is DBNull.Value Then
                Pass = DS.Tables(0).Rows(0)(1)
            End If

        End If

        'não tem espaço? estou a presumir que se o login tiver espaço é pq não tem login
        If Trim(Login) = "" Then
            ' A blank login becomes the identity number. For example, with no student-system user
            ' and NumID "12345678", the login is "12345678".
            Login = BI
        End If

        ' sem login então vai ser Número de contribuinte
        If Trim(Pass) = "" Then
            ' A blank password becomes the NIF.
            Pass = CF
        End If

        ' This is checked after the credentials are built: a teacher that already has an account
        ' gets nothing new.
        Dim IDUtilProf As Integer = DaIDUtilizadorProfissional(IDProfessorProf, connectionStringFinal)

        If IDUtilProf <> 0 Then
            Exit Sub
        End If

        SQL = "SELECT PK_Utilizador FROM RM_Utilizador WHERE (Login = '" & Replace(Login, "'", "''") & "') GROUP BY PK_Utilizador"

        Dim DS1 As DataSet = Util.GetDataSet(connectionStringFinal, SQL)

        ' If any account already uses this login, the teacher gets neither an account nor a
        ' profile.
        If DS1.Tables(0).Rows.Count <> 0 Then
            Exit Sub
        End If

        SQL = "INSERT INTO RM_Utilizador (FK_Professor, NomeUtilizador, Login, Password, Email, Escola) "
        ' Escola 1 matches the FK_Escola 1 written by InsereProfessor.
        SQL = SQL & "VALUES (" & IDProfessorProf & ", '" & NomeProfessor & "', '" & Replace(Login, "'", "''") & "', '" & Replace(Pass, "'", "''") & "', '" & Email & "', 1)"

        UtilService.ExecuteSQL(connectionStringFinal, SQL)

        ' The new account's key is read back through FK_Professor. A result of 0 means no linked
        ' row exists, and the profile step is skipped.
        Dim IDUtil As Integer = DaIDUtilizadorProfissional(IDProfessorProf, connectionStringFinal)

        If IDUtil = 0 Then
            Exit Sub
        End If

        SQL = "INSERT INTO  RM_UtilizadorEmPerfil (FK_Utilizador, FK_Perfil) "
        ' Every account created here gets profile 2.
        SQL = SQL & "VALUES (" & IDUtil & ", 2)"

        UtilService.ExecuteSQL(connectionStringFinal, SQL)


    End Sub

    ''' <summary>
    ''' Returns the PK_Utilizador of an account linked to this teacher key, or 0 when there is none;
    ''' callers treat 0 as "no account". If several accounts are linked, the one the server returns
    ''' first is used.
    ''' </summary>
    Private Function DaIDUtilizadorProfissional(ByVal IDProfessorProf As Integer, ByVal connectionStringFinal As String) As Integer

        Dim SQL As String = ""
        Dim Util As New UtilService

        SQL = "SELECT PK_Utilizador FROM RM_Utilizador WHERE (FK_Professor = " & IDProfessorProf & ") GROUP BY PK_Utilizador"

        Dim DS As DataSet = Util.GetDataSet(connectionStringFinal, SQL)

        If DS.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        If Not DS.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return DS.Tables(0).Rows(0)(0)
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Gives current-year enrolments a copy of the guardian the same student had in the previous
    ''' year. Each copy is a new D_EncarregadoEducacao row. It is found again by name through
    ''' GetPKEE, written into the new enrolment and logged. Without CopiarTudo, only enrolments with
    ''' no guardian are touched; with it, existing guardians are replaced by a fresh copy. All
    ''' queries use the shared cnn connection.
    ''' </summary>
    Public Sub CopiaEEAnoLetivoAnterior(ByVal AnoLetivoAnterior As Integer, ByVal AnoLetivoAtual As Integer, ByVal CopiarTudo As Boolean)
        Dim Log As New LogService
        Dim Util As New UtilService
        Dim SQL As String = ""
        Dim ds As New DataSet
        Dim dsEE As New DataSet

        'para ir buscar os EEs do/s aluno/s no ano letivo anterior
        SQL = "SELECT M_Matricula.FK_Aluno, M_Matricula.PK_Matricula, M_Matricula.EncarregadoEducacao, D_EncarregadoEducacao.Nome "
        SQL = SQL & "FROM  M_OfertaTurno INNER JOIN "
        SQL = SQL & "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL = SQL & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL = SQL & "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        SQL = SQL & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
        SQL = SQL & "D_EncarregadoEducacao ON M_Matricula.EncarregadoEducacao = D_EncarregadoEducacao.PK_EncarregadoEducacao "
        SQL = SQL & "WHERE (M_Turma.AnoLectivo = " & AnoLetivoAnterior & ") "
        SQL = SQL & " AND (M_Matricula.EncarregadoEducacao <> 0 AND NOT M_Matricula.EncarregadoEducacao IS NULL) "
        SQL = SQL & "GROUP BY M_Matricula.FK_Aluno, M_Matricula.PK_Matricula, M_Matricula.EncarregadoEducacao, D_EncarregadoEducacao.Nome "

        ' Reads previous-year enrolments that have a guardian, one row per enrolment, each with
        ' the guardian's name for the later lookup.
        dsEE = Util.GetDataSet(cnn, SQL)

        'para ir buscar os alunos no ano letivo atual que ainda não têm encarregados de educação (todos, se CopiarTudo)
        SQL = "SELECT M_Matricula.FK_Aluno, M_Matricula.PK_Matricula, M_Matricula.EncarregadoEducacao "
        SQL = SQL & "FROM  M_OfertaTurno INNER JOIN "
        SQL = SQL & "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL = SQL & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL = SQL & "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        SQL = SQL & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        SQL = SQL & "WHERE (M_Turma.AnoLectivo = " & AnoLetivoAtual & ") "

        If Not CopiarTudo Then
            SQL = SQL & " AND (M_Matricula.EncarregadoEducacao = 0 OR M_Matricula.EncarregadoEducacao IS NULL) "
        End If

        SQL = SQL & "GROUP BY M_Matricula.FK_Aluno, M_Matricula.PK_Matricula, M_Matricula.EncarregadoEducacao"

        ds = Util.GetDataSet(cnn, SQL)

        For Each dr As DataRow In ds.Tables(0).Rows

            Dim FKMatriculaNova As Integer = dr.Try(Of Integer)("PK_Matricula", 0)
            Dim FKAluno As Integer = dr.Try(Of Integer)("FK_Aluno", 0)
            Dim EEAntigo As Integer = dr.Try(Of Integer)("EncarregadoEducacao", 0)

            'se tem encarregado de educação anterior
            Dim drsEE() As DataRow = dsEE.Tables(0).Select("FK_Aluno = " & FKAluno & "")

            ' Matching is by student only. If the student had several previous-year enrolments,
            ' the first matching row supplies the guardian.
            If Not drsEE Is Nothing AndAlso drsEE.Count > 0 Then

                Dim EEActualNovaPK As Integer = drsEE(0)("EncarregadoEducacao")
                Dim EENome As String = drsEE(0)("Nome")

                ' An Integer in If is True when non-zero. dsEE already excludes 0, so this holds
                ' for every matched row.
                If EEActualNovaPK Then

                    'para copiar o EE do ano anterior
                    Dim EENovo As Integer = 0

                    ' The INSERT names no target columns, so the SELECT list must match the
                    ' table's insertable columns in order.
                    SQL = "INSERT INTO D_EncarregadoEducacao "
                    SQL = SQL & "SELECT Tipo, Nome, Residencia, FK_CodigoPostal, Telefone, Telemovel, Fax, Email, NIF, FK_Nacionalidade, FK_Naturalidade, FK_Distrito, FK_Concelho, FK_Freguesia, FK_FormacaoProfissional, FK_Profissao, FK_SituacaoEmprego "
                    SQL = SQL & "FROM D_EncarregadoEducacao "
                    SQL = SQL & "WHERE (PK_EncarregadoEducacao = " & EEActualNovaPK & ")"

                    Util.ExecuteSQL(cnn, SQL)

                    ' The copy is taken to be the highest-keyed guardian with the same name other
                    ' than the source. If this returns 0, no copy was found and the enrolment is
                    ' left as it was.
                    EENovo = GetPKEE(EENome, EEActualNovaPK)

                    If EENovo Then
                        SQL = "UPDATE M_Matricula SET EncarregadoEducacao = " & EENovo & " WHERE (PK_Matricula = " & FKMatriculaNova & ")"
                        Util.ExecuteSQL(cnn, SQL)

                        ' EEAntigo is the current enrolment's guardian before the change, or 0
                        ' when it had none.
                        Log.SaveLog("COPIAR EE DO ANO LETIVO ANTERIOR", "", "FKALuno: " & FKAluno & " # FKMatricula: " & FKMatriculaNova & " # EEAntigo: " & EEAntigo & " # EENovo: " & EENovo & "", "", Nothing, "INOVAR")
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns the highest D_EncarregadoEducacao key with this name, skipping PKIgnorar, or 0. For
    ''' example, rows 40, 41 and 57 with the same name and PKIgnorar 40 give 57. MAX returns one row
    ''' even without matches; its value is then null and falls back to 0.
    ''' </summary>
    Private Function GetPKEE(ByVal Nome As String, ByVal PKIgnorar As Integer) As Integer
        Dim SQL As String = ""
        Dim Util As New UtilService

        SQL = "SELECT MAX(PK_EncarregadoEducacao) AS PK FROM D_EncarregadoEducacao WHERE (Nome = '" & Replace(Nome, "'", "''") & "') AND (PK_EncarregadoEducacao <> " & PKIgnorar & ") "

        Dim DS As DataSet = Util.GetDataSet(cnn, SQL)

        If DS.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        If Not DS.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return DS.Tables(0).Rows(0)(0)
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Deletes each enrolment in list order through MatriculaService, passing True and the log
    ''' details. An empty list does nothing.
    ''' </summary>
    Public Sub DeleteMatriculas(ByVal LPKSMatricula As List(Of Integer), ByVal EnderecoIP As String, ByVal NomeUtilizador As String)

        Dim MatriculaSR As New MatriculaService

        For i As Integer = 0 To LPKSMatricula.Count - 1
            MatriculaSR.ApagaMatriculaAluno(LPKSMatricula(i), True, EnderecoIP, NomeUtilizador)
        Next

    End Sub

    ''' <summary>
    ''' Removes the recovery-period registrations of a year that have no grade and are not marked as
    ''' missed. Each one is logged before its row is deleted by key.
    ''' </summary>
    Public Sub DeleteAlunosEpocaRecuperacao(ByVal AnoLetivo As Integer, ByVal EnderecoIP As String, ByVal UtilizadorLog As String)

        Dim SQL As String = ""
        Dim Util As New UtilService
        Dim LogSR As New LogService

        SQL = "SELECT PK_ProvaRecuperacao, FK_LinhaMatriculaModulo, FK_Aluno, FK_Turma, FK_Disciplina, FK_Modulo, Nota, DataNota, FK_EpocaRecuperacao, FaltouProva "
        SQL = SQL & "FROM M_ProvaRecuperacao "
        SQL = SQL & "WHERE (AnoLectivo = " & AnoLetivo & ") AND (FaltouProva = 0) AND (Nota = 0)"

        Dim DS As DataSet = Util.GetDataSet(cnn, SQL)

        For Each DR As DataRow In DS.Tables(0).Rows

            Dim PKProvaRecuperacao As Integer = DR.Try("PK_ProvaRecuperacao", 0)
            Dim FKLinhaMatriculaModulo As Integer = DR.Try("FK_LinhaMatriculaModulo", 0)
            Dim FK_Aluno As Integer = DR.Try("FK_Aluno", 0)
            Dim FK_Turma As Integer = DR.Try("FK_Turma", 0)
            Dim FK_Disciplina As Integer = DR.Try("FK_Disciplina", 0)
            Dim FK_Modulo As Integer = DR.Try("FK_Modulo", 0)
            ' Nota holds the DataNota text and is used only in the log line.
            Dim Nota As String = DR.Try(Of String)("DataNota", "")
            Dim FK_EpocaRecuperacao As Integer = DR.Try("FK_EpocaRecuperacao", 0)

            Dim Obs As String = "Apagou Registo PK: " & PKProvaRecuperacao & ", FKLinhaMatriculaModulo: " & FKLinhaMatriculaModulo & ", FKALuno: " & FK_Aluno & ", FKTurma: " & FK_Turma & ", FKDisciplina: " & FK_Disciplina & " "

            Obs = Obs & ", FKModulo: " & FK_Modulo & ", DataNota: " & Nota & ", FKEpoca: " & FK_EpocaRecuperacao

            LogSR.SaveLog("APAGOU INSCRICAO EPOCA RECUPERACAO", EnderecoIP, Obs, "", Nothing, UtilizadorLog)

            ActiveRecord(Of ProvaRecuperacao).Delete(PKProvaRecuperacao)

        Next

    End Sub

    ''' <summary>
    ''' Clears EscalaoAse on every enrolment of the year that has a value, logging the old value
    ''' first. The query has no DISTINCT, so an enrolment with lines in several turns is logged and
    ''' cleared once per line.
    ''' </summary>
    Public Sub DeleteEscaloes(ByVal AnoLetivo As Integer, ByVal EnderecoIP As String, ByVal UtilizadorLog As String)

        Dim SQL As String = ""
        Dim Util As New UtilService
        Dim LogSR As New LogService

        SQL = "SELECT M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Matricula.EscalaoAse, M_OfertaCurricular.FK_Turma "
        SQL = SQL & "FROM M_OfertaCurricular INNER JOIN "
        SQL = SQL & "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        SQL = SQL & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
        SQL = SQL & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL = SQL & "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula "
        ' In SQL a null EscalaoAse fails the <> '' test, so those enrolments are not read.
        SQL = SQL & "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_Matricula.EscalaoAse <> '') "

        Dim DS As DataSet = Util.GetDataSet(cnn, SQL)

        For Each DR As DataRow In DS.Tables(0).Rows

            Dim PKMatricula As Integer = DR.Try("PK_Matricula", 0)
            Dim FK_Aluno As Integer = DR.Try("FK_Aluno", 0)
            Dim FK_Turma As Integer = DR.Try("FK_Turma", 0)
            Dim EscalaoAsmae As String = DR.Try(Of String)("EscalaoAse", "")

            Dim Obs As String = "Apagou Escalao PKMatricula: " & PKMatricula & ", FKALuno: " & FK_Aluno & ", FKTurma: " & FK_Turma & ", Escalao: " & EscalaoAsmae & " "

            LogSR.SaveLog("APAGOU ESCALOES ANO LETIVO", EnderecoIP, Obs, "", Nothing, UtilizadorLog)

            SQL = "update M_Matricula set M_Matricula.EscalaoAse = '' WHERE (PK_Matricula = " & PKMatricula & ") "
            UtilService.ExecuteSQL(cnn, SQL)

        Next

    End Sub

    ''' <summary>
    ''' Lists the accounts of every teacher linked to more than one RM_Utilizador account. The
    ''' output is plain text blocks separated by a line of asterisks. It is an empty string when no
    ''' teacher has duplicates.
    ''' </summary>
    Public Function GetUtilizadoresComMesmoProfessor() As String

        Dim Util As New UtilService
        Dim SQL As String = ""
        Dim FrasesHTML As String = ""

        'para ir buscar os Utilizadores (Contas) que estão repetidos nos professores
        SQL = "SELECT RM_Utilizador.FK_Professor "
        SQL = SQL & "FROM RM_Utilizador INNER JOIN P_Professor ON RM_Utilizador.FK_Professor = P_Professor.PK_Professor "
        SQL = SQL & "GROUP BY RM_Utilizador.FK_Professor "
        ' Keeps teacher keys other than 0 that appear on two or more accounts. For example,
        ' teacher 12 with two accounts yields two blocks.
        SQL = SQL & "HAVING (RM_Utilizador.FK_Professor <> 0) AND (COUNT(RM_Utilizador.FK_Professor) > 1) "

        Dim DSSD As DataSet = Util.GetDataSet(cnn, SQL)

        For Each DrSD As DataRow In DSSD.Tables(0).Rows

            SQL = "SELECT RM_Utilizador.NomeUtilizador, RM_Utilizador.Login, P_Professor.Nome "
            SQL = SQL & "FROM RM_Utilizador INNER JOIN P_Professor ON RM_Utilizador.FK_Professor = P_Professor.PK_Professor "
            ' One query runs per duplicated teacher, returning all of that teacher's accounts.
            SQL = SQL & "WHERE (RM_Utilizador.FK_Professor = " & DrSD.Try("FK_Professor", 0) & ") "

            Dim DSSD_ As DataSet = Util.GetDataSet(cnn, SQL)

            For Each DrSD_ As DataRow In DSSD_.Tables(0).Rows

                Dim Utilizador As String = DrSD_.Try(Of String)("NomeUtilizador", "")
                Dim Login As String = DrSD_.Try(Of String)("Login", "")
                Dim Docente As String = DrSD_.Try(Of String)("Nome", "")
                FrasesHTML = FrasesHTML & "Nome Utilizador : '" & Utilizador & "'"
                FrasesHTML = FrasesHTML & vbCrLf & "Login Utilizador : '" & Login & "'"
                FrasesHTML = FrasesHTML & vbCrLf & "Docente: '" & Docente & "'" & vbCrLf & "*******************************************************" & vbCrLf
            Next

        Next
        Return FrasesHTML
    End Function

    ''' <summary>
    ''' Sets the SASE level and the family allowance level on one enrolment and logs the change. An
    ''' unknown key changes nothing and writes no log.
    ''' </summary>
    Public Sub UpdateEscaloesSasePorCSV(ByVal FKMatricula As Integer, ByVal Escalao As String, ByVal AbonoFamilia As Integer, ByVal EnderecoIP As String, ByVal Utilizador As String)
        Dim Mat As New Matricula(FKMatricula)

        If Mat.IsNew Then Exit Sub

        Mat.EscalaoAse = Escalao
        Mat.EscalaoAbonoFamilia = AbonoFamilia
        Mat.Save("AUXILIO IMPORTAR ESCALOES CSV")
        Dim Log As New LogService
        Log.SaveLog("AUXILIO IMPORTAR ESCALOES CSV", EnderecoIP, "ALTEROU MATRICULA PK: " & Mat.Pk_Matricula & " ESCALAO: " & Escalao & " ABONO FAMILIA: " & AbonoFamilia, "", Nothing, Utilizador)
    End Sub

End Class
End Namespace
