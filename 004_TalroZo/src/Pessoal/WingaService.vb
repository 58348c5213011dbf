' Exports a teacher's teaching activities from the WinGA database into PessoalActivLectiva
' records, keyed by the teacher's NIF. Each of the four export routines follows the same path. It
' queries WinGA for the teacher's classes, gets a course code from BuscaCurso2 and maps that code
' to a course ID on the VencimentosP connection through DaIDCursoMISIPeloCodigo. It then builds a
' class label with BuscaTurma and, for subject-based classes, a "CODE NAME" label with
' BuscaDisciplina, before saving. BuscaCurso2 reads Tmp_RelCursosDAPP_2, so
' CriaTabelaRelCursosDapp2 must have created and seeded that table first.
' VerificaDisciplinasNaTabelaAntiga afterwards fills in saved records whose subject ID is still 0,
' using the legacy PessoalActivLectiva_DisciplinasAntigas table and a fixed ID mapping.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALVENC
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace Pessoal
''' <summary>
''' Holds no fields or shared state. Every method builds SQL text, runs it through MilaLia.Core.SQL
''' on the WinGA or VencimentosP connection, and reads the first matching row.
''' </summary>
Public Class WingaService

    ''' <summary>
    ''' Course code lookup used only by BuscaCurso2's ENSPROF branch. It queries WinGA_RelCursosDAPP
    ''' on VencimentosP and returns Codigo_DAPP from the first matching row, or "" when nothing
    ''' matches. The ByRef parameters are only read here.
    ''' </summary>
    Private Function BuscaCurso(ByRef Sistema As String, ByRef Ciclo As String, ByRef ID_Curso As String) As String
        Dim SQL As String
        Dim TabTmp As DataTable
        Dim CodCurso As String
        CodCurso = ""
        SQL = "SELECT * FROM WinGA_RelCursosDAPP "
        SQL += "WHERE ("
        ' Sistema should be one of the five listed values, because the " AND Ciclo=..." text
        ' appended next relies on a TipoEnsino term already opening the WHERE group. SECUNDARIO,
        ' BASICO and 1CICLO all share the letter 'D'.
        Select Case Sistema
            Case "SECUNDARIO", "BASICO", "1CICLO"
                SQL += "TipoEnsino='D' "
            Case "NOCTURNO"
                SQL += "TipoEnsino='R' "
            Case "ENSPROF"
                SQL += "TipoEnsino='P' "
        End Select
        ' Single quotes are doubled so that Ciclo and ID_Curso stay inside their SQL string
        ' literals.
        SQL += " AND Ciclo='" & Replace(Ciclo, "'", "''") & "' AND ID_Curso='" & Replace(ID_Curso, "'", "''") & "')"
        TabTmp = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
        ' When several rows match, the first row returned decides the code.
        If TabTmp.Rows.Count <> 0 Then
            CodCurso = TabTmp.Rows(0).Try("Codigo_DAPP", "")
        Else
            CodCurso = ""
        End If
        Return CodCurso
    End Function
    ''' <summary>
    ''' Returns a course code as text, or "" when no code is found. In most branches the code is the
    ''' Codigo column of Tmp_RelCursosDAPP_2, filtered by Sistema plus whichever of Ano, Ciclo,
    ''' Caracter or Tipo that branch uses. Two paths skip that table: CEF-type BASICO courses return
    ''' ID_CursoME as given, and ENSPROF delegates to BuscaCurso. A Sistema that matches no Case
    ''' leaves SQL empty, so the result is "". Callers convert any non-empty result with CInt, so
    ''' the code must be numeric text.
    ''' </summary>
    Public Function BuscaCurso2(Sistema As String, ID_Curso As String, Optional ByRef Ano As Integer = 0, Optional ByRef ID_CursoME As String = "") As String
        Dim SQL As String = ""
        Dim Tab As DataTable
        Dim Ciclo As Integer
        Dim Caracter As String = ""
        Dim CodCurso As String
        Dim Agrupamento As String = ""
        Dim TipoCurso As String = ""
        CodCurso = ""
        Select Case Sistema
            ' Pre-school filters on Sistema alone. The seeded table has a single PREESCOLAR row,
            ' so this returns 900000.
            Case "PREESCOLAR"
                SQL = "SELECT * FROM Tmp_RelCursosDAPP_2 "
                SQL += "WHERE ("
                SQL += "Sistema='" & Sistema & "' "
                SQL += ")"
            ' First-cycle rows are chosen by Ano. For example, Ano 3 matches the seeded row
            ' 911003.
            Case "1CICLO"
                SQL = "SELECT * FROM Tmp_RelCursosDAPP_2 "
                SQL += "WHERE ("
                SQL += "Sistema='" & Sistema & "' "
                SQL += " AND Ano=" & Ano
                SQL += ")"
            Case "BASICO"
                ' ID_Curso is concatenated without quotes, so it must be numeric text for this
                ' query to run.
                SQL = "SELECT * FROM Cursos WHERE ID_Curso=" & ID_Curso
                Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
                If Tab.Rows.Count <> 0 Then
                    Dim R As DataRow
                    Dim ID_TipoCEF As Integer
                    Dim Tipo_Cursos As String
                    R = Tab.Rows(0)
                    ID_TipoCEF = R.Try("ID_TipoCEF", 0)
                    Tipo_Cursos = R.Try("Ciclo", "")
                    ' A course with a positive ID_TipoCEF, or one whose Ciclo is "9", takes its
                    ' code straight from ID_CursoME. Clearing SQL stops the final
                    ' Tmp_RelCursosDAPP_2 lookup from overwriting that value.
                    If Val(ID_TipoCEF) > 0 Or Tipo_Cursos = "9" Then
                        SQL = ""
                        CodCurso = ID_CursoME
                    Else
                        ' A non-numeric Ciclo leaves Ciclo at 0, and no seeded BASICO row has
                        ' cycle 0, so the result is "". Example: Ciclo "3" with Ano 8 matches
                        ' 931008.
                        If IsNumeric(Tipo_Cursos) Then Ciclo = CInt(Tipo_Cursos)
                        SQL = "SELECT * FROM Tmp_RelCursosDAPP_2 "
                        SQL += "WHERE ("
                        SQL += "Sistema='" & Sistema & "' "
                        SQL += " AND Ano=" & Ano
                        SQL += " AND Ciclo=" & Ciclo
                        SQL += ")"
                    End If
                Else
                    ' No Cursos row for the ID gives "".
                    SQL = ""
                End If
            Case "SECUNDARIO"
                ' Secondary courses always use cycle 4. The only thing read from CursosN1 is the
                ' Caracter letter, plus Agrupamento when that letter is "G".
                Ciclo = 4
                SQL = "SELECT * FROM CursosN1 WHERE ID_Curso='" & Replace(ID_Curso, "'", "''") & "'"
                Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
                If Tab.Rows.Count <> 0 Then
                    Dim R As DataRow
                    R = Tab.Rows(0)
                    If R.Try("Caracter", "") = "T" Then
                        Caracter = "T"
                    ElseIf R.Try("Caracter", "") = "A" Then
                        Caracter = "A"
                    ElseIf R.Try("Caracter", "") = "G" Then
                        Agrupamento = R.Try("Agrupamento", "")
                        ' Agrupamento 1 to 4 keeps the letter "G", while 9 or "C" becomes "C". Any
                        ' other value leaves Caracter empty, which matches no seeded SECUNDARIO
                        ' row. Example: Ano 11 with Agrupamento "9" gives Caracter 'C', which
                        ' matches 941211.
                        If Agrupamento = "1" Or Agrupamento = "2" Or Agrupamento = "3" Or Agrupamento = "4" Then
                            Caracter = "G"
                        ElseIf Agrupamento = "9" Or Agrupamento = "C" Then
                            Caracter = "C"
                        End If
                    End If
                    SQL = "SELECT * FROM Tmp_RelCursosDAPP_2 "
                    SQL += "WHERE ("
                    SQL += "Sistema='" & Sistema & "' "
                    SQL += " AND Ano=" & Ano
                    SQL += " AND Ciclo=" & Ciclo
                    SQL += " AND Caracter='" & Caracter & "' "
                    SQL += ")"
                Else
                    SQL = ""
                End If
            Case "NOCTURNO"
                ' The Ciclo column of CursosNoc decides the filter. "1" to "3" become the numeric
                ' cycle with no Tipo filter. "S" becomes cycle 4 and adds TipoCurso as the Tipo
                ' filter. Any other value leaves Ciclo at 0 and matches nothing.
                SQL = "SELECT * FROM CursosNoc WHERE ID_Curso=" & ID_Curso & ""
                Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
                If Tab.Rows.Count <> 0 Then
                    Dim R As DataRow
                    Dim Ciclo_ As String
                    Dim Tipo_Curso As String
                    R = Tab.Rows(0)
                    Ciclo_ = R.Try("Ciclo", "")
                    Tipo_Curso = R.Try("TipoCurso", "")
                    Select Case Ciclo_
                        Case "1", "2", "3"
                            Ciclo = CInt(Val(Ciclo_))
                            TipoCurso = ""
                        Case "S"
                            Ciclo = 4
                            TipoCurso = Tipo_Curso
                    End Select
                    SQL = "SELECT * FROM Tmp_RelCursosDAPP_2 "
                    SQL += "WHERE ("
                    SQL += "Sistema='" & Sistema & "' "
                    SQL += " AND Ciclo=" & Ciclo
                    ' Without a Tipo filter, cycle 4 matches several NOCTURNO rows (942400 to
                    ' 942700), and whichever the query returns first is used. Example: Ciclo "S"
                    ' with TipoCurso "B" matches only 942600.
                    If TipoCurso <> "" Then
                        SQL += " AND Tipo='" & Replace(TipoCurso, "'", "''") & "' "
                    End If
                    SQL += ")"
                Else
                    SQL = ""
                End If
            Case "ENSPROF"
                ' Professional courses read their cycle from CursosNoc, then resolve the code
                ' through BuscaCurso on the other connection. SQL is cleared so that result is
                ' kept.
                SQL = "SELECT * FROM CursosNoc WHERE ID_Curso=" & ID_Curso & ""
                Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
                If Tab.Rows.Count <> 0 Then
                    Dim R As DataRow
                    Dim Ciclo_ As String
                    R = Tab.Rows(0)
                    Ciclo_ = R.Try("Ciclo", "")
                    CodCurso = BuscaCurso(Sistema, Ciclo_, ID_Curso)
                End If
                SQL = ""
        End Select
        ' Shared final step for every branch that left a query in SQL. It reads Codigo from the
        ' first matching Tmp_RelCursosDAPP_2 row.
        If SQL <> "" Then
            Dim TabTmp As DataTable
            TabTmp = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
            If TabTmp.Rows.Count <> 0 Then
                'DAPP
                CodCurso = TabTmp.Rows(0).Try("Codigo", "")
            Else
                'DAPP
                CodCurso = ""
            End If
        End If
        Return CodCurso
    End Function

    ''' <summary>
    ''' Returns the ID of the first Me_Tab_Completa_Disciplina row whose CodDisc equals Codigo, or 0
    ''' when there is none. The code is written as a quoted literal. The export routines use it with
    ''' fixed codes 10002 and 10001.
    ''' </summary>
    Private Function DaIDDisciplinaPeloCodigo(ByVal Codigo As Integer) As Integer
        Dim SQL As String
        Dim Tabela As DataTable
        Dim Resultado As Integer
        Resultado = 0
        ' SubSonic builds only the SELECT ... FROM part of the statement. The WHERE and GROUP BY
        ' clauses are appended as plain text.
        SQL = DB.Select(Me_Tab_Completa_Disciplina.Columns.Id).From(Me_Tab_Completa_Disciplina.Schema).BuildSqlStatement
        SQL += " WHERE (" & Me_Tab_Completa_Disciplina.Columns.CodDisc & " = '" & Codigo & "') GROUP BY " & Me_Tab_Completa_Disciplina.Columns.Id
        Tabela = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
        If Tabela.Rows.Count = 0 Then
            Resultado = 0
        Else
            Resultado = Tabela.Rows(0).Try("ID", 0)
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Builds the class label stored on each activity, based on the row's Sistema column. Every
    ''' export query supplies that column, sometimes as a constant. A Sistema outside the listed
    ''' cases returns "".
    ''' </summary>
    Public Function BuscaTurma(RSTurmas As DataRow, AnoLectivoMISI As Integer) As String
        Dim O As String
        Dim Classe As String
        Dim Sistema As String
        Dim TipoCurso As String
        Dim Ano As Integer
        O = ""
        Classe = ""
        Sistema = RSTurmas.Try("Sistema", "")
        Select Case Sistema
            Case "BASICO" 'Básico
                TipoCurso = RSTurmas.Try("TipoCurso", "")
                Dim Turma As String
                Turma = RSTurmas.Try("Turma", "")
                Ano = RSTurmas.Try("Ano", 0)
                ' For start years from 2007 on, TipoCurso decides the prefix. Example: TipoCurso
                ' "9+1" with Turma "A" gives "CEF_A", and an unlisted TipoCurso with Ano 7 and
                ' Turma "B" gives "R_7B".
                If AnoLectivoMISI >= 2007 Then
                    Select Case TipoCurso
                        Case "12+1", "CET"
                            O = "CET" & "_" & Turma
                        Case "REC2"
                            O = "N_2" & "_" & Turma
                        Case "EFA"
                            O = "EFA" & "_" & Turma
                        Case "PIEF"
                            O = "PIEF" & "_" & Turma
                        Case "CEF", "9+1"
                            O = "CEF" & "_" & Turma
                        Case Else
                            O = "R_" & Ano & Turma
                    End Select
                Else
                    ' Before 2007, only year 91 gets a course prefix, and any TipoCurso other than
                    ' "12+1" or "REC2" falls back to "CEF_".
                    If Ano = 91 Then
                        Select Case TipoCurso
                            Case "12+1"
                                O = "CET" & "_" & Turma
                            Case "REC2"
                                O = "N_2" & "_" & Turma
                            Case Else
                                O = "CEF" & "_" & Turma
                        End Select
                    Else
                        O = "R_" & Ano & Turma
                    End If
                End If
            ' First-cycle rows reach this branch with the constant Sistema '1CICLO' from their
            ' query, so they get the "R_" form.
            Case "SECUNDARIO", "1CICLO" 'Secundário, 1º Ciclo
                Dim Turma As String
                Turma = RSTurmas.Try("Turma", "")
                Ano = RSTurmas.Try("Ano", 0)
                O = "R_" & Ano & Turma
            Case "PREESCOLAR" 'Pré-Escolar
                Dim Ciclo As Integer
                Classe = RSTurmas.Try("Classe", "")
                ' Spaces are removed from the room name. The pre-school query fixes Ciclo at -1,
                ' so a Classe of "Sala A" gives "I_-1_SalaA".
                Classe = Classe.Replace(" ", "")
                Ciclo = RSTurmas.Try("Ciclo", 0)
                O = "I_" & Ciclo & "_" & Classe
            Case "NOCTURNO"
                Dim Ciclo As String
                Dim Turma As String
                Turma = RSTurmas.Try("Turma", "")
                Ciclo = RSTurmas.Try("Ciclo", "")
                ' Ciclo is kept as text, so a "S" cycle with Turma "A" gives "N_SA".
                O = "N_" & Ciclo & Turma
            Case "ENSPROF" 'Ensino Profissional
                Dim Turma As String
                Dim Ciclo As String
                Turma = RSTurmas.Try("Turma", "")
                Ciclo = RSTurmas.Try("Ciclo", "")
                O = "P_" & Ciclo & Turma
        End Select
        Return O
    End Function

    ''' <summary>
    ''' Returns the first ID from the table named by Tabela where the column Campo equals Codigo, or
    ''' 0 when there is none. Table and column names are inserted as identifiers, and the code is
    ''' written unquoted. The export routines pass the code string from BuscaCurso2, which is
    ''' converted to Integer on the call.
    ''' </summary>
    Public Function DaIDCursoMISIPeloCodigo(ByVal Tabela As String, ByVal Campo As String, ByVal Codigo As Integer) As Integer
        Dim SQL As String
        Dim TabDADOS As DataTable
        Dim Resultado As Integer
        Resultado = 0
        SQL = "SELECT ID FROM " & Tabela & " WHERE (" & Campo & " = " & Codigo & ") GROUP BY ID"
        TabDADOS = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
        If TabDADOS.Rows.Count = 0 Then
            Resultado = 0
        Else
            Resultado = TabDADOS.Rows(0).Try("ID", 0)
        End If
        Return Resultado
    End Function

    ' Converte o ID de Disciplina WinGA no Código da Disciplina MISI
    Public Function DaCodigoDisciplinaMISI_Nocturno(ByVal IDDisciplina As String, ByVal IDTurma As Integer) As Integer
        Dim SQL As String
        Dim Tabela As DataTable
        Dim Resultado As Integer
        Resultado = 0
        ' Evening classes keep their subject-to-code links in Nocturno_TurmasDisc. A missing link
        ' returns 0, and BuscaDisciplina treats 0 as "not associated".
        SQL = "SELECT CodigoME FROM Nocturno_TurmasDisc WHERE (ID_Turma = " & IDTurma & ") AND (ID_Discip = '" & Replace(IDDisciplina, "'", "''") & "') GROUP BY CodigoME"
        Tabela = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
        If Tabela.Rows.Count = 0 Then
            Resultado = 0
        Else
            Resultado = Tabela.Rows(0).Try("CodigoME", 0)
        End If
        Return Resultado
    End Function
    ''' <summary>
    ''' Same lookup as the evening variant above, but against TurmasDisc for daytime basic and
    ''' secondary classes.
    ''' </summary>
    Public Function DaCodigoDisciplinaMISI(ByVal IDDisciplina As String, ByVal IDTurma As Integer) As Integer
        Dim SQL As String
        Dim Tabela As DataTable
        Dim Resultado As Integer
        Resultado = 0
        SQL = "SELECT CodigoME FROM TurmasDisc WHERE (ID_Turma = " & IDTurma & ") AND (ID_Discip = '" & Replace(IDDisciplina, "'", "''") & "') GROUP BY CodigoME"
        Tabela = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
        If Tabela.Rows.Count = 0 Then
            Resultado = 0
        Else
            Resultado = Tabela.Rows(0).Try("CodigoME", 0)
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Returns "CODE NAME" in upper case. Example: code 22227 with name "Inglês" gives "22227
    ''' INGLÊS". Both failure texts also begin with "0 ", so callers that split on spaces get "0" as
    ''' the code. The Nocturno flag only chooses which class-subject table maps the WinGA subject to
    ''' a code.
    ''' </summary>
    Private Function BuscaDisciplina(ByRef ID_Disciplina As String, ByRef IDTurma As Integer, ByRef Nocturno As Boolean) As String
        Dim SQL As String
        Dim Tab As DataTable
        Dim O As String
        Dim Codigo As Integer
        SQL = ""
        O = ""
        If Nocturno Then
            Codigo = DaCodigoDisciplinaMISI_Nocturno(ID_Disciplina, IDTurma)
        Else
            Codigo = DaCodigoDisciplinaMISI(ID_Disciplina, IDTurma)
        End If
        If Codigo = 0 Then
            O = "0 Disciplina Não associada (" & ID_Disciplina & ")"
        Else
            ' The name is read from Me_Tab_Completa_Disciplina on VencimentosP. Grouping by code
            ' and name collapses duplicate rows for the same pair.
            SQL = DB.Select(Me_Tab_Completa_Disciplina.Columns.CodDisc, Me_Tab_Completa_Disciplina.Columns.Disciplina).From(Me_Tab_Completa_Disciplina.Schema).BuildSqlStatement
            SQL += " WHERE (" & Me_Tab_Completa_Disciplina.Columns.CodDisc & "= " & Codigo & ")"
            SQL += " GROUP BY " & Me_Tab_Completa_Disciplina.Columns.CodDisc & "," & Me_Tab_Completa_Disciplina.Columns.Disciplina
            Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
            If Tab.Rows.Count <> 0 Then
                O = Tab.Rows(0).Try(Me_Tab_Completa_Disciplina.Columns.CodDisc, "") & " " & Tab.Rows(0).Try(Me_Tab_Completa_Disciplina.Columns.Disciplina, "")
            Else
                O = "0 (" & ID_Disciplina & ") Disciplina não associada "
            End If
        End If
        ' UCase is applied to the whole text, including the failure messages.
        Return UCase(O)
    End Function

    ''' <summary>
    ''' Saves one activity per distinct first-cycle class of the teacher, always with subject code
    ''' 10002. It does nothing when c1_turmas has no CargaTeorica column.
    ''' </summary>
    Public Sub MISI_Exp_Pessoal_ActividadesLectivas_1Ciclo(ByVal IdFuncionario As Integer, Nif As Integer, ByVal UtilizadorLOG As String)
        Dim SQL As String
        Dim TabDADOS As DataTable
        Dim IDCurso As Integer
        Dim Ano_Anterior As Integer
        Dim Ano_Actual As Integer
        Dim IDTurma As Integer
        Dim AnoLectivo As Integer
        Dim CargaTeorica As Integer
        Dim CargaPratica As Integer
        Dim CargaPCT As Integer
        Dim Sistema As String
        Dim CodCurso As String
        Dim Ciclo As String

        Dim IDDisciplina As Integer

        If UtilService.VerificaExisteCampoTabela(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, "c1_turmas", "CargaTeorica") Then
            IDDisciplina = DaIDDisciplinaPeloCodigo(10002)
            ' Constant columns (Sistema '1CICLO', Ciclo 1, ID_Curso 0) give the row the shape that
            ' BuscaTurma and BuscaCurso2 expect.
            SQL = "SELECT '1CICLO' AS Sistema, 0 AS ID_Actividade, 0 AS ID_TurmasDisc, c1_turmas.NIF, c1_turmas.ID_Turma, c1_turmas.Ano, c1_turmas.Turma, 0 AS ID_Curso, 1 AS Ciclo, c1_turmas.CargaTeorica, c1_turmas.CargaPratica, c1_turmas.CargaPCT, Ano_Lectivo "
            SQL += "FROM c1_turmas "
            SQL += "WHERE (NIF = " & Nif & ") "
            SQL += "ORDER BY ID_Turma;"

            TabDADOS = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)

            'ID_Turma, Ano_Lectivo, Turma, Ano, CargaTeorica, CargaPratica, CargaPCT, Sistema, ID_Actividade, ID_TurmasDisc
            If TabDADOS.Rows.Count <> 0 Then
                'inicializa a variaveis
                Ano_Anterior = 0
                For Each R As DataRow In TabDADOS.Rows
                    Ciclo = R.Try(Of String)("Ciclo", "")
                    IDTurma = R.Try("ID_Turma", 0)
                    AnoLectivo = R.Try("Ano_Lectivo", 0)
                    CargaTeorica = R.Try("CargaTeorica", 0)
                    CargaPratica = R.Try("CargaPratica", 0)
                    CargaPCT = R.Try("CargaPCT", 0)
                    Sistema = R.Try(Of String)("Sistema", "")
                    Ano_Actual = R.Try("Ano", 0)
                    ' Ano_Anterior holds the previous row's ID_Turma. Rows are ordered by
                    ' ID_Turma, so repeated rows for a class sit next to each other and only the
                    ' first is saved. A leading row with ID_Turma 0 equals the initial 0 and is
                    ' skipped.
                    If Ano_Anterior <> IDTurma Then
                        'se mudou de turma entao vai buscar os restantes dados e actualiza a tabela
                        CodCurso = BuscaCurso2(Sistema, "", Val(Ano_Actual))
                        If CodCurso = "" Then
                            IDCurso = 0
                        ElseIf CInt(CodCurso) >= 900000 And CInt(CodCurso) <= 942700 Then
                            IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_EnsinoRegular_Ou_Recorrente, Me_EnsinoRegular_Ou_Recorrente.Columns.Codigo, CodCurso)
                        Else
                            IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_CursosCEF_Efa_Profissional, Me_CursosCEF_Efa_Profissional.Columns.CodCurso, CodCurso)
                        End If

                        Dim Actividade_Lectiva As New PessoalActivLectiva
                        Actividade_Lectiva.IDFuncionario = IdFuncionario
                        Actividade_Lectiva.Turma = BuscaTurma(R, AnoLectivo)
                        Actividade_Lectiva.IDCurso = IDCurso
                        Actividade_Lectiva.IDDisciplina = IDDisciplina
                        Actividade_Lectiva.Disciplina = "10002 1º Ciclo do Ensino Básico"
                        Actividade_Lectiva.HorasTeoricas = Val(CargaTeorica)
                        Actividade_Lectiva.HorasPraticas = Val(CargaPratica)
                        Actividade_Lectiva.HorasPCT = Val(CargaPCT)
                        ' AnoLectivo + 1 is computed before the & concatenations, so a start year
                        ' becomes "start/next", for example the year followed by a slash and the
                        ' following year.
                        Actividade_Lectiva.AnoLectivo = AnoLectivo & "/" & AnoLectivo + 1
                        ' A new PessoalActivLectiva instance is created and saved for each
                        ' distinct class, with UtilizadorLOG passed to Save.
                        Actividade_Lectiva.Save(UtilizadorLOG)
                    End If
                    ' Remembered so the next row can tell whether the class has changed.
                    Ano_Anterior = R.Try("ID_Turma", 0)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as DaIDDisciplinaPeloCodigo, but the code is written unquoted. Callers pass the
    ''' first token of a BuscaDisciplina label, which is converted to Integer on the call, so a
    ''' non-numeric token throws.
    ''' </summary>
    Public Function DaIDDisciplinaMISIPeloCodigo(ByVal Codigo As Integer) As Integer
        Dim SQL As String
        Dim Tabela As DataTable
        Dim Resultado As Integer
        Resultado = 0
        SQL = DB.Select(Me_Tab_Completa_Disciplina.Columns.Id).From(Me_Tab_Completa_Disciplina.Schema).BuildSqlStatement
        SQL += " WHERE (" & Me_Tab_Completa_Disciplina.Columns.CodDisc & "= " & Codigo & ")"
        SQL += " GROUP BY " & Me_Tab_Completa_Disciplina.Columns.Id
        Tabela = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
        If Tabela.Rows.Count = 0 Then
            Resultado = 0
        Else
            Resultado = Tabela.Rows(0).Try("ID", 0)
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Saves one activity per Turmas_Professores row of the teacher whose Apagado is 0 or NULL,
    ''' with no grouping by class. Each row is resolved to a course ID and a subject label before
    ''' saving.
    ''' </summary>
    Public Sub MISI_Exp_Pessoal_ActividadesLectivas_Bas_Sec(IdFuncionario As Integer, Nif As Integer, UtilizadorLOG As String)
        Dim SQL As String
        Dim TabDADOS As DataTable

        Dim IDCurso As Integer
        Dim IDDisciplina As Integer
        Dim StrCodigoCurso As String
        Dim StrNomeDisciplina As String

        ' Sistema is derived from the school year: years 10, 11 and 12 become SECUNDARIO and every
        ' other year becomes BASICO. This routine therefore only ever uses those two BuscaCurso2
        ' branches.
        SQL = "SELECT CASE WHEN (Turmas.Ano IN (10,11,12)) THEN 'SECUNDARIO' ELSE 'BASICO' END AS Sistema, Turmas_Professores.ID_Actividade, Turmas_Professores.ID_TurmasDisc, Turmas_Professores.NIF, Turmas_Professores.CargaTeorica, Turmas_Professores.CargaPratica, Turmas_Professores.CargaPCT, Turmas_Professores.Apagado, TurmasDisc.ID_Discip, TurmasDisc.ID_Turma, Turmas.Ano, Turmas.Turma, Turmas.ID_Curso, CursoS.ID_TipoCEF, CursoS.ID_AreaEstudo, CursoS.TipoCurso, CursoS.Ciclo, CursoS.ID_CursoME, Turmas.AnoLectivo "
        ' The RIGHT JOIN keeps class rows whose course has no CursoS match, and their CursoS
        ' columns come back null.
        SQL += "FROM CursoS RIGHT JOIN (Turmas_Professores INNER JOIN (Turmas INNER JOIN TurmasDisc ON Turmas.ID_Turma = TurmasDisc.ID_Turma) ON Turmas_Professores.ID_TurmasDisc = TurmasDisc.ID_TurmasDisc) ON CursoS.ID_Curso_T = Turmas.ID_Curso "
        SQL += "WHERE (Turmas_Professores.NIF = " & Nif & ") AND ((Turmas_Professores.Apagado = 0) OR (Turmas_Professores.Apagado IS NULL)) "
        SQL += "ORDER BY TurmasDisc.ID_Turma;"

        TabDADOS = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)

        If TabDADOS.Rows.Count <> 0 Then
            'inicializa a variaveis
            For Each R As DataRow In TabDADOS.Rows
                Dim Sistema As String
                Dim ID_Curso As String
                Dim Ano As Integer
                Dim ID_CursoME As String
                Sistema = R.Try(Of String)("Sistema", "")
                ID_Curso = R.Try(Of String)("ID_Curso", "")
                Ano = R.Try("Ano", 0)
                ID_CursoME = R.Try(Of String)("ID_CursoME", "")

                ' ID_CursoME is passed through so that BuscaCurso2 can return it directly for
                ' CEF-type basic courses.
                StrCodigoCurso = BuscaCurso2(Sistema, ID_Curso, CInt(Val(Ano)), ID_CursoME)
                If StrCodigoCurso = "" Then
                    IDCurso = 0
                ElseIf CInt(StrCodigoCurso) >= 900000 And CInt(StrCodigoCurso) <= 942700 Then
                    IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_EnsinoRegular_Ou_Recorrente, Me_EnsinoRegular_Ou_Recorrente.Columns.Codigo, StrCodigoCurso)
                Else
                    IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_CursosCEF_Efa_Profissional, Me_CursosCEF_Efa_Profissional.Columns.CodCurso, StrCodigoCurso)
                End If

                Dim ID_Disciplina As Integer
                Dim ID_Turma As Integer
                Dim AnoLectivo As Integer
                Dim CargaTeorica As Integer
                Dim CargaPratica As Integer
                Dim CargaPCT As Integer
                Dim Turma As String
                Dim Disc() As String

                ID_Disciplina = R.Try(Of Integer)("ID_Discip", 0)
                ID_Turma = R.Try("ID_Turma", 0)
                AnoLectivo = R.Try("AnoLectivo", 0)
                CargaTeorica = R.Try("CargaTeorica", 0)
                CargaPratica = R.Try("CargaPratica", 0)
                CargaPCT = R.Try("CargaPCT", 0)

                ' False selects the daytime TurmasDisc table for the subject-code link.
                StrNomeDisciplina = BuscaDisciplina(CStr(ID_Disciplina), ID_Turma, False)
                Disc = Split(StrNomeDisciplina, " ")

                ' UBound above 0 means the label holds at least one space. Example: "22227 INGLÊS"
                ' splits into two parts, and Disc(0) "22227" is then looked up. A failure label
                ' yields "0", so code 0 is looked up.
                If UBound(Disc) > 0 Then
                    IDDisciplina = DaIDDisciplinaMISIPeloCodigo(Disc(0))
                Else
                    IDDisciplina = 0
                End If

                Dim Actividade_Lectiva As New PessoalActivLectiva
                Actividade_Lectiva.IDFuncionario = IdFuncionario
                Actividade_Lectiva.Turma = BuscaTurma(R, AnoLectivo)
                Actividade_Lectiva.IDCurso = IDCurso
                Actividade_Lectiva.IDDisciplina = IDDisciplina
                Actividade_Lectiva.Disciplina = StrNomeDisciplina
                Actividade_Lectiva.HorasTeoricas = Val(CargaTeorica)
                Actividade_Lectiva.HorasPraticas = Val(CargaPratica)
                Actividade_Lectiva.HorasPCT = Val(CargaPCT)
                Actividade_Lectiva.AnoLectivo = AnoLectivo & "/" & AnoLectivo + 1
                Actividade_Lectiva.Save(UtilizadorLOG)
                Turma = R.Try(Of Integer)("ID_Turma", 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the basic/secondary export, but over the Nocturno_ tables with inner joins.
    ''' Sistema comes from Nocturno_Turmas, so BuscaCurso2 takes its NOCTURNO or ENSPROF branch.
    ''' Every non-deleted teacher-subject row is saved as its own activity.
    ''' </summary>
    Public Sub MISI_Exp_Pessoal_ActividadesLectivas_Noc_Prof(IdFuncionario As Integer, Nif As Integer, UtilizadorLOG As String)
        Dim SQL As String
        Dim TabDADOS As DataTable

        Dim IDCurso As Integer
        Dim IDDisciplina As Integer
        Dim StrCodigoCurso As String
        Dim StrNomeDisciplina As String

        SQL = "SELECT Nocturno_Turmas.Sistema, Nocturno_Turmas_Professores.ID_Actividade, Nocturno_Turmas_Professores.ID_TurmasDisc, Nocturno_Turmas_Professores.NIF, Nocturno_Turmas_Professores.CargaTeorica, Nocturno_Turmas_Professores.CargaPratica, Nocturno_Turmas_Professores.CargaPCT, Nocturno_Turmas_Professores.Apagado, Nocturno_TurmasDisc.ID_Discip, Nocturno_TurmasDisc.ID_Turma, Nocturno_Turmas.Turma, Nocturno_Turmas.ID_Curso, Nocturno_Turmas.Ciclo, Nocturno_Turmas.AnoLectivo "
        SQL += "FROM Nocturno_Turmas INNER JOIN (Nocturno_TurmasDisc INNER JOIN Nocturno_Turmas_Professores ON Nocturno_TurmasDisc.ID_TurmasDisc = Nocturno_Turmas_Professores.ID_TurmasDisc) ON Nocturno_Turmas.ID_Turma = Nocturno_TurmasDisc.ID_Turma "
        SQL += "WHERE (Nocturno_Turmas_Professores.NIF = " & Nif & ")  AND ((Nocturno_Turmas_Professores.Apagado = 0) OR (Nocturno_Turmas_Professores.Apagado IS NULL)) "
        SQL += "ORDER BY Nocturno_TurmasDisc.ID_Turma;"

        TabDADOS = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)

        If TabDADOS.Rows.Count <> 0 Then
            'inicializa a variaveis
            For Each R As DataRow In TabDADOS.Rows
                Dim Sistema As String
                Dim ID_Curso As String
                Sistema = R.Try(Of String)("Sistema", "")
                ID_Curso = R.Try(Of String)("ID_Curso", "")

                Dim ID_Disciplina As Integer
                Dim ID_Turma As Integer
                Dim AnoLectivo As Integer
                Dim CargaTeorica As Integer
                Dim CargaPratica As Integer
                Dim CargaPCT As Integer
                Dim Turma As String
                Dim Disc() As String

                ID_Turma = R.Try("ID_Turma", 0)
                ID_Disciplina = R.Try(Of Integer)("ID_Discip", 0)
                AnoLectivo = R.Try("AnoLectivo", 0)
                CargaTeorica = R.Try("CargaTeorica", 0)
                CargaPratica = R.Try("CargaPratica", 0)
                CargaPCT = R.Try("CargaPCT", 0)

                ' Ano is omitted because the NOCTURNO and ENSPROF branches of BuscaCurso2 do not
                ' use it.
                StrCodigoCurso = BuscaCurso2(Sistema, ID_Curso)
                If StrCodigoCurso = "" Then
                    IDCurso = 0
                ElseIf CInt(StrCodigoCurso) >= 900000 And CInt(StrCodigoCurso) <= 942700 Then
                    IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_EnsinoRegular_Ou_Recorrente, Me_EnsinoRegular_Ou_Recorrente.Columns.Codigo, StrCodigoCurso)
                Else
                    IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_CursosCEF_Efa_Profissional, Me_CursosCEF_Efa_Profissional.Columns.CodCurso, StrCodigoCurso)
                End If

                ' True selects the Nocturno_TurmasDisc table for the subject-code link.
                StrNomeDisciplina = BuscaDisciplina(CStr(ID_Disciplina), ID_Turma, True)
                Disc = Split(StrNomeDisciplina, " ")

                If UBound(Disc) > 0 Then
                    IDDisciplina = DaIDDisciplinaMISIPeloCodigo(Disc(0))
                Else
                    IDDisciplina = 0
                End If


                Dim Actividade As New PessoalActivLectiva
                Actividade.IDFuncionario = IdFuncionario
                ' The row's own Ciclo and Turma columns feed BuscaTurma's "N_" or "P_" label.
                Actividade.Turma = BuscaTurma(R, AnoLectivo)
                Actividade.IDCurso = IDCurso
                Actividade.IDDisciplina = IDDisciplina
                Actividade.Disciplina = StrNomeDisciplina
                Actividade.HorasTeoricas = Val(CargaTeorica)
                Actividade.HorasPraticas = Val(CargaPratica)
                Actividade.HorasPCT = Val(CargaPCT)
                Actividade.AnoLectivo = AnoLectivo & "/" & AnoLectivo + 1
                Actividade.Save(UtilizadorLOG)
                Turma = R.Try(Of Integer)("ID_Turma", 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves one activity per pre-school room (ID_Classe) of the teacher, always with subject code
    ''' 10001. It does nothing when C1_Pre_Classes has no CargaTeorica column.
    ''' </summary>
    Public Sub MISI_Exp_Pessoal_ActividadesLectivas_PreEscolar(ByVal IdFuncionario As Integer, Nif As Integer, ByVal UtilizadorLOG As String)
        Dim SQL As String
        Dim TabDADOS As DataTable
        Dim IDCurso As Integer
        Dim Ano_Anterior As Integer
        Dim Ano_Actual As Integer
        Dim IDTurma As Integer
        Dim AnoLectivo As Integer
        Dim CargaTeorica As Integer
        Dim CargaPratica As Integer
        Dim CargaPCT As Integer
        Dim Sistema As String
        Dim CodCurso As String
        Dim Ciclo As String

        Dim IDDisciplina As Integer

        If UtilService.VerificaExisteCampoTabela(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, "C1_Pre_Classes", "CargaTeorica") Then
            IDDisciplina = DaIDDisciplinaPeloCodigo(10001)
            ' Constant columns supply Sistema 'PREESCOLAR' and Ciclo -1 for BuscaTurma. Ordering
            ' by ID_Classe and then AnoLectivo makes each room's earliest year the row that gets
            ' saved.
            SQL = "SELECT 'PREESCOLAR' AS Sistema, 0 AS ID_Actividade, 0 AS ID_TurmasDisc, C1_Pre_Classes.NIF, C1_Pre_Classes.ID_Classe, C1_Pre_Classes.Classe, -1 AS Ciclo, C1_Pre_Classes.CargaTeorica, C1_Pre_Classes.CargaPratica, C1_Pre_Classes.CargaPCT, AnoLectivo "
            SQL += "FROM C1_Pre_Classes "
            SQL += "WHERE (NIF=" & Nif & ") "
            SQL += "ORDER BY C1_Pre_Classes.ID_Classe, AnoLectivo;"

            TabDADOS = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)

            If TabDADOS.Rows.Count <> 0 Then
                'inicializa a variaveis
                Ano_Anterior = 0
                For Each R As DataRow In TabDADOS.Rows
                    Ciclo = R.Try(Of String)("Ciclo", "")
                    IDTurma = R.Try("ID_Classe", 0)
                    AnoLectivo = R.Try("AnoLectivo", 0)
                    CargaTeorica = R.Try("CargaTeorica", 0)
                    CargaPratica = R.Try("CargaPratica", 0)
                    CargaPCT = R.Try("CargaPCT", 0)
                    Sistema = R.Try(Of String)("Sistema", "")
                    Ano_Actual = R.Try("Ano", 0)
                    ' Only the first row of each ID_Classe run is saved, because Ano_Anterior
                    ' holds the previous row's ID_Classe.
                    If Ano_Anterior <> IDTurma Then
                        'se mudou de turma entao vai buscar os restantes dados e actualiza a tabela
                        CodCurso = BuscaCurso2(Sistema, "")
                        If CodCurso = "" Then
                            IDCurso = 0
                        ElseIf CInt(CodCurso) >= 900000 And CInt(CodCurso) <= 942700 Then
                            IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_EnsinoRegular_Ou_Recorrente, Me_EnsinoRegular_Ou_Recorrente.Columns.Codigo, CodCurso)
                        Else
                            IDCurso = DaIDCursoMISIPeloCodigo(Tables.Me_CursosCEF_Efa_Profissional, Me_CursosCEF_Efa_Profissional.Columns.CodCurso, CodCurso)
                        End If

                        Dim Actividade_Lectiva As New PessoalActivLectiva
                        Actividade_Lectiva.IDFuncionario = IdFuncionario
                        Actividade_Lectiva.Turma = BuscaTurma(R, AnoLectivo)
                        Actividade_Lectiva.IDCurso = IDCurso
                        Actividade_Lectiva.IDDisciplina = IDDisciplina
                        Actividade_Lectiva.Disciplina = "10001 Educação Pré-Escolar"
                        Actividade_Lectiva.HorasTeoricas = Val(CargaTeorica)
                        Actividade_Lectiva.HorasPraticas = Val(CargaPratica)
                        Actividade_Lectiva.HorasPCT = Val(CargaPCT)
                        Actividade_Lectiva.AnoLectivo = AnoLectivo & "/" & AnoLectivo + 1
                        Actividade_Lectiva.Save(UtilizadorLOG)
                    End If
                    Ano_Anterior = IDTurma
                Next
            End If
        End If
    End Sub
#Region "CriaTabelas"
    ''' <summary>
    ''' Errors are swallowed, so calling this when the table does not exist has no effect. With no
    ''' local variable here, SQL refers to MilaLia.Core.SQL.
    ''' </summary>
    Public Sub ApagarTabelaRelCursosDapp2()
        Try
            ' CriaTabelaRelCursosDapp2 seeds only when the table is missing, so dropping the table
            ' first is how its rows get rebuilt.
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, "DROP TABLE Tmp_RelCursosDAPP_2", SQL.EmptyParam)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates and seeds the course-code table that BuscaCurso2 reads, but only when the table is
    ''' absent. An existing table is left with whatever rows it already holds. Each row's Sistema,
    ''' Ciclo, Ano, Caracter and Tipo values are the keys BuscaCurso2 filters on.
    ''' </summary>
    Public Sub CriaTabelaRelCursosDapp2()
        Dim SQL As String
        If Not UtilService.VerificaExisteTabela(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, "Tmp_RelCursosDAPP_2") Then
            SQL = "CREATE TABLE Tmp_RelCursosDAPP_2 (Codigo INT NULL, Designacao VARCHAR(255) NULL, Sistema VARCHAR(255) NULL, Ciclo INT NULL, Ano INT NULL, Caracter VARCHAR(255) NULL, Tipo VARCHAR(255) NULL)"
            MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)

            ' All inserts are sent as one semicolon-separated batch in a single call.
            SQL = "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (900000, 'Educação Pré-escolar', 'PREESCOLAR', 0, 0, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911001, 'Básico Regular - 1.º ano', '1CICLO', 1, 1, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911002, 'Básico Regular - 2.º ano', '1CICLO', 1, 2, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911003, 'Básico Regular - 3.º ano', '1CICLO', 1, 3, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911004, 'Básico Regular - 4.º ano', '1CICLO', 1, 4, '', '') ; "
            ' Rows with an empty Sistema are never returned by BuscaCurso2, because every one of
            ' its queries filters on a non-empty Sistema.
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911401, 'Básico Regular - Ensino Artístico Especializado - 1.º ano', '', 1, 1, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911402, 'Básico Regular - Ensino Artístico Especializado - 2.º ano', '', 1, 2, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911403, 'Básico Regular - Ensino Artístico Especializado - 3.º ano', '', 1, 3, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (911404, 'Básico Regular - Ensino Artístico Especializado - 4.º ano', '', 1, 4, '', '') ; "
            ' NOCTURNO rows have Ano 0, and BuscaCurso2's NOCTURNO query filters by cycle and
            ' optional Tipo, never by year.
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (912000, 'Básico Recorrente - 1.º Ciclo', 'NOCTURNO', 1, 0, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (921005, 'Básico Regular  - 5.º ano', 'BASICO', 2, 5, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (921006, 'Básico Regular  - 6.º ano', 'BASICO', 2, 6, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (921405, 'Básico Regular - Ensino Artístico Especializado - 5.º ano', '', 2, 5, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (921406, 'Básico Regular - Ensino Artístico Especializado - 6.º ano', '', 2, 6, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (922000, 'Básico Recorrente - 2.º Ciclo', 'NOCTURNO', 2, 0, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931007, 'Básico Regular  - 7.º ano', 'BASICO', 3, 7, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931008, 'Básico Regular  - 8.º ano', 'BASICO', 3, 8, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931009, 'Básico Regular  - 9.º ano', 'BASICO', 3, 9, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931407, 'Básico Regular - Ensino Artístico Especializado - 7.º ano', '', 3, 7, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931408, 'Básico Regular - Ensino Artístico Especializado - 8.º ano', '', 3, 8, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (931409, 'Básico Regular - Ensino Artístico Especializado - 9.º ano', '', 3, 9, '', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (932000, 'Básico Recorrente - 3.º Ciclo', 'NOCTURNO', 3, 0, '', '') ; "
            ' Caracter G, C, T and A on secondary rows are the letters derived from CursosN1 in
            ' BuscaCurso2. Example: year 12 with 'T' matches 941312.
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941110, 'Secundário Regular - Cursos Gerais - 10.º ano', 'SECUNDARIO', 4, 10, 'G', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941111, 'Secundário Regular - Cursos Gerais - 11.º ano', 'SECUNDARIO', 4, 11, 'G', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941112, 'Secundário Regular - Cursos Gerais - 12.º ano', 'SECUNDARIO', 4, 12, 'G', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941210, 'Secundário Regular - Cursos Científico-Humanísticos - 10.º ano', 'SECUNDARIO', 4, 10, 'C', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941211, 'Secundário Regular - Cursos Científico-Humanísticos - 11.º ano', 'SECUNDARIO', 4, 11, 'C', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941212, 'Secundário Regular - Cursos Científico-Humanísticos - 12.º ano', 'SECUNDARIO', 4, 12, 'C', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941310, 'Secundário Regular - Cursos Tecnológicos - 10.º ano', 'SECUNDARIO', 4, 10, 'T', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941311, 'Secundário Regular - Cursos Tecnológicos - 11.º ano', 'SECUNDARIO', 4, 11, 'T', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941312, 'Secundário Regular - Cursos Tecnológicos - 12.º ano', 'SECUNDARIO', 4, 12, 'T', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941410, 'Secundário Regular - Ensino Artístico Especializado - 10.º ano', 'SECUNDARIO', 4, 10, 'A', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941411, 'Secundário Regular - Ensino Artístico Especializado - 11.º ano', 'SECUNDARIO', 4, 11, 'A', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (941412, 'Secundário Regular - Ensino Artístico Especializado - 12.º ano', 'SECUNDARIO', 4, 12, 'A', '') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (942400, 'Secundário Recorrente - Ensino Artístico Especializado', 'NOCTURNO', 4, 0, '', '') ; "
            ' Tipo M, B and U are compared against CursosNoc.TipoCurso when a NOCTURNO course has
            ' cycle "S".
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (942500, 'Secundário Recorrente - Módulos ', 'NOCTURNO', 4, 0, '', 'M') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (942600, 'Secundário Recorrente - Blocos ', 'NOCTURNO', 4, 0, '', 'B') ; "
            SQL += "INSERT INTO Tmp_RelCursosDAPP_2 (Codigo, Designacao, Sistema, Ciclo, Ano, Caracter, Tipo) VALUES (942700, 'Secundário Recorrente - Unidades ', 'NOCTURNO', 4, 0, '', 'U') "
            MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, SQL, MilaLia.Core.SQL.EmptyParam)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Looks up the legacy subject for an activity by matching all of its identifying fields in
    ''' PessoalActivLectiva_DisciplinasAntigas on VencimentosP. It returns the "ID#code#name" string
    ''' from DaIDDisciplinaPelaTabelaAntiga, or "" when no row matches or the legacy ID is unmapped.
    ''' </summary>
    Public Function DaDadosDisciplinaTabelaAntiga(IDFuncionario As Integer, Turma As String, IDCurso As Integer, AnoLectivo As String, HTeoricas As Double, HPraticas As Double, HorasPCT As Double) As String
        Dim O As String
        Dim SQL As String
        Dim Tab As DataTable

        'preve que a disciplina esteja na tabela antiga
        O = ""
        SQL = "SELECT IDDisciplina "
        SQL += "FROM PessoalActivLectiva_DisciplinasAntigas "
        ' The hour values are turned into text and any comma is replaced by a dot, so a value
        ' written as 1,5 under a comma-decimal culture becomes the SQL number 1.5. Text fields
        ' have their quotes doubled.
        SQL += "WHERE (IDFuncionario = " & IDFuncionario & ") AND (Turma = '" & Replace(Turma, "'", "''") & "') AND (IDCurso = " & IDCurso & ") AND (HorasTeoricas = " & Replace(HTeoricas, ",", ".") & ") AND (HorasPraticas = " & Replace(HPraticas, ",", ".") & ") AND (HorasPCT = " & Replace(HorasPCT, ",", ".") & ") AND (AnoLectivo = '" & Replace(AnoLectivo, "'", "''") & "') "
        SQL += "GROUP BY IDDisciplina"
        Tab = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, MilaLia.Core.SQL.EmptyParam)
        If Tab.Rows.Count = 0 Then
            O = ""  'nao encontrada disciplina associada
        Else
            'encontrou a disciplina 
            Dim IDDisc As Integer
            ' GROUP BY collapses rows that share an IDDisciplina. When several different IDs
            ' match, the first one returned is used.
            IDDisc = Tab.Rows(0).Try("IDDisciplina", 0)
            O = DaIDDisciplinaPelaTabelaAntiga(IDDisc)
        End If
        ' devolve a disciplina encontrada
        Return O
    End Function

    ''' <summary>
    ''' Fixed mapping from a legacy subject ID to a '#'-separated string of three fields. Several
    ''' legacy IDs share one entry, for example 5 and 15. Unlisted IDs return "", which the caller
    ''' treats as no match.
    ''' </summary>
    Public Function DaIDDisciplinaPelaTabelaAntiga(ByRef IDDisciplina As Integer) As String
        Dim O As String
        Select Case IDDisciplina

            Case 3
                O = "12#21010#Educação Visual e Tecnológica"
            Case 4
                O = "48#21224#Educação Musical"
            Case 5, 15
                O = "240#22227#Inglês"
            Case 6, 16
                O = "216#22203#Francês"
            Case 7
                O = "243#22303#Língua Portuguesa"
            Case 8
                O = "254#22505#História e Geografia de Portugal"
            Case 9, 36
                O = "466#46104#Matemática"
            Case 10
                O = "412#42001#Ciências da Natureza"
            Case 11, 39
                O = "741#81301#Educação Física"
            Case 12
                O = "5#21003#Desenho"
            Case 13
                O = "79#21255#Música"
            Case 14
                O = "53#21229#Expressão Dramática"
            Case 17
                O = "214#22201#Alemão"
            Case 18
                O = "223#22210#Língua Estrangeira - Espanhol"
            Case 19
                O = "219#22206#Latim"
            Case 20
                O = "217#22204#Grego"
            Case 21
                O = "246#22306#Português"
            Case 22
                O = "250#22501#História"
            Case 23
                O = "265#22601#Filosofia"
            Case 24
                O = "277#31101#Psicologia"
            Case 25
                O = "282#31202#Sociologia"
            Case 26
                O = "286#31402#Economia"
            Case 27
                O = "340#34401#Contabilidade"
            Case 28
                O = "394#38001#Direito"
            Case 29
                O = "419#42101#Biologia"
            Case 30
                O = "413#42002#Ciências Naturais"
            Case 31
                O = "439#44002#Física e Química"
            Case 32
                O = "445#44101#Física"
            Case 33
                O = "447#44201#Química"
            Case 34
                O = "457#44303#Geografia"
            Case 35
                O = "461#44307#Geologia"
            Case 37
                O = "529#48152#Informática"
            Case 38
                O = "554#52006#Educação Tecnológica"
            Case 40
                O = "809#99915#Outra (a decidir pela escola)"
            Case Else
                O = ""
        End Select
        Return O
    End Function

    ''' <summary>
    ''' Fills in the subject of this employee's saved activities whose IDDisciplina is still 0,
    ''' using the legacy table. It only runs when PessoalActivLectiva_DisciplinasAntigas exists on
    ''' VencimentosP.
    ''' </summary>
    Public Sub VerificaDisciplinasNaTabelaAntiga(IdFuncionario As Integer, UtilizadorLOG As String)
        Dim Tabela As DataTable

        If UtilService.VerificaExisteTabela(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, "PessoalActivLectiva_DisciplinasAntigas") Then
            ' SubSonic selects the employee's PessoalActivLectiva rows where IDDisciplina equals
            ' 0.
            Tabela = DB.Select().From(PessoalActivLectiva.Schema).Where(PessoalActivLectiva.Columns.IDDisciplina).IsEqualTo(0).And(PessoalActivLectiva.Columns.IDFuncionario).IsEqualTo(IdFuncionario).ExecuteDataSet.Tables(0)
            For Each R As DataRow In Tabela.Rows
                Dim ID As Integer
                Dim Turma As String
                Dim IDCurso As Integer
                Dim AnoLectivo As String
                Dim HTeoricas As Integer
                Dim HPraticas As Integer
                Dim HorasPCT As Integer

                ID = R.Try("ID", 0)
                Turma = R.Try("Turma", "")
                IDCurso = R.Try("IDCurso", 0)
                AnoLectivo = R.Try("AnoLectivo", "")
                HTeoricas = R.Try("HorasTeoricas", 0)
                HPraticas = R.Try("HorasPraticas", 0)
                HorasPCT = R.Try("HorasPCT", 0)

                If ID <> 0 Then
                    Dim Dados() As String
                    ' The legacy lookup matches on the activity's own Turma, IDCurso, AnoLectivo
                    ' and hours, so those values must equal the legacy row exactly.
                    Dados = Split(DaDadosDisciplinaTabelaAntiga(IdFuncionario, Turma, IDCurso, AnoLectivo, HTeoricas, HPraticas, HorasPCT), "#")
                    ' A mapped result such as "240#22227#Inglês" splits into three parts, giving
                    ' UBound 2. An empty result splits into one element and is skipped.
                    If UBound(Dados) = 2 Then
                        'Unico registo
                        Dim Actividade_Lectiva As New PessoalActivLectiva(ID)
                        ' The record is reloaded by its ID, and the first field is assigned to the
                        ' Integer IDDisciplina through implicit conversion.
                        Actividade_Lectiva.IDDisciplina = Dados(0)
                        ' The label takes the same "CODE NAME" upper-case form as BuscaDisciplina.
                        ' Example: "22227 INGLÊS".
                        Actividade_Lectiva.Disciplina = Dados(1) & " " & UCase(Dados(2))
                        Actividade_Lectiva.Save(UtilizadorLOG)
                    End If
                End If
            Next
        End If
    End Sub
End Class
End Namespace
