' Brings discipline, curricular module, profile and teacher-synthesis rows into line with given
' values. It builds SQL text and runs it through Actualizacoes_Funcoes.GetDataSet and ExecuteSQL
' on the SubSonicProvider default connection. Several methods first run a SELECT to decide whether
' a change is needed and only then issue an UPDATE, INSERT or DELETE, so repeating a call after it
' has taken effect changes nothing. Text values are embedded between single quotes with any quote
' doubled. InsereModulo passes each new module to InsereModuloNasOfertas once per curricular
' matrix of the discipline.
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>
    ''' Fills in the abbreviation only when the discipline has none. An existing value such as 'MAT'
    ''' is left as it is; CorrigeAbreviaturaDisciplina is the overwriting counterpart.
    ''' </summary>
    Public Shared Sub InsereAbreviaturaDisciplina(ByVal Abreviatura As String, ByVal IDDisciplina As Integer)

        Dim SQL As String = ""

        ' GROUP BY collapses repeated values to one row. If the discipline does not exist, the
        ' result has no rows, Rows(0) throws, and the empty Catch turns the call into a no-op.
        SQL = "SELECT Sigla FROM C_Disciplina WHERE (PK_Disciplina = " & IDDisciplina & ") GROUP BY Sigla "

        Try

            ' A NULL Sigla is filled in and the method returns, because the CStr test below would
            ' fail on DBNull.
            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL).Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                SQL = "UPDATE C_Disciplina SET Sigla = '" & Replace(Abreviatura, "'", "''") & "' WHERE (PK_Disciplina = " & IDDisciplina & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                Exit Sub
            End If

            ' Re-runs the same query. An empty-string Sigla is treated like NULL; any other value
            ' is kept.
            If CStr(Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL).Tables(0).Rows(0).Item(0)) = "" Then
                SQL = "UPDATE C_Disciplina SET Sigla = '" & Replace(Abreviatura, "'", "''") & "' WHERE (PK_Disciplina = " & IDDisciplina & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets NomeExtenso only when no matching row already carries the given name. A nonzero
    ''' CodigoMISI switches the match from PK_Disciplina to Cod_Misi.
    ''' </summary>
    Public Shared Sub CorrigeNomeDisciplina(ByVal Nome As String, ByVal IDDisciplina As Integer, Optional ByVal CodigoMISI As Integer = 0)

        Dim SQL As String = ""

        If CodigoMISI <> 0 Then
            SQL = "SELECT PK_Disciplina FROM C_Disciplina WHERE (Cod_Misi = " & CodigoMISI & ") AND (NomeExtenso = '" & Replace(Nome, "'", "''") & "') GROUP BY PK_Disciplina "
        Else
            SQL = "SELECT PK_Disciplina FROM C_Disciplina WHERE (PK_Disciplina = " & IDDisciplina & ") AND (NomeExtenso = '" & Replace(Nome, "'", "''") & "') GROUP BY PK_Disciplina "
        End If

        Try

            ' Any matching row that already has the name stops the update. Otherwise the UPDATE
            ' keyed on Cod_Misi rewrites every row with that code, not just one.
            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL).Tables(0).Rows.Count = 0 Then

                If CodigoMISI <> 0 Then
                    SQL = "UPDATE C_Disciplina SET NomeExtenso = '" & Replace(Nome, "'", "''") & "' WHERE (Cod_Misi = " & CodigoMISI & ") "
                Else
                    SQL = "UPDATE C_Disciplina SET NomeExtenso = '" & Replace(Nome, "'", "''") & "' WHERE (PK_Disciplina = " & IDDisciplina & ") "
                End If

                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates a module only if none exists with the same Designacao and Codigo. Once created, it
    ''' is attached to every curricular matrix of the discipline.
    ''' </summary>
    Public Shared Sub InsereModulo(ByVal IDDisciplina As Integer, ByVal Numero As Integer, ByVal Codigo As String, ByVal Designacao As String, ByVal CargaHoraria As Double, ByVal NaoEditavel As Integer)

        Dim SQL As String = ""
        ' The existence check ignores the discipline, so an identical module created for another
        ' discipline blocks both the insert and the linking below.
        Dim sqlConsulta As String = "SELECT  PK_ModuloCurricular FROM C_ModuloCurricular WHERE (Designacao = '" & Replace(Designacao, "'", "''") & "') AND (Codigo = '" & Replace(Codigo, "'", "''") & "') GROUP BY PK_ModuloCurricular "
        Dim sqlSeleccion As String = ""
        Dim dsMod As System.Data.DataSet
        Dim dr As System.Data.DataRow
        Dim IDModulo As Integer

        Try

            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlConsulta).Tables(0).Rows.Count = 0 Then

                IDModulo = 0

                SQL = "INSERT INTO C_ModuloCurricular (Numero, Codigo, Designacao, CargaHoraria, NaoEditavel, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                ' CargaHoraria is written with the invariant culture, so 1.5 becomes 1.5 rather
                ' than 1,5. The dates are formatted dd-MM-yyyy to match CONVERT style 105, and
                ' their time part is dropped.
                SQL &= "VALUES (" & Numero & ", '" & Replace(Codigo, "'", "''") & "', '" & Replace(Designacao, "'", "''") & "', " & CargaHoraria.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & NaoEditavel & ", NULL, CONVERT(DATETIME, '" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "

                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

                ' Reads back the new key by re-running the existence query. If several rows match,
                ' Rows(0) takes the first one returned.
                IDModulo = CInt(Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlConsulta).Tables(0).Rows(0).Item(0))

                sqlSeleccion = "SELECT PK_MatrizCurricular FROM C_MatrizCurricular WHERE (FK_Disciplina = " & IDDisciplina & ")"

                dsMod = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlSeleccion)

                ' Each matrix of the discipline receives the module with the same Numero and
                ' CargaHoraria. No matrices means the module is created but linked nowhere.
                For Each dr In dsMod.Tables(0).Rows

                    InsereModuloNasOfertas(IDModulo, CInt(dr.Item("PK_MatrizCurricular")), Numero, CargaHoraria, True)

                Next

            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Overwrites a module's Designacao unconditionally. A nonzero CodigoInterno selects the row by
    ''' that column instead of by IDModulo.
    ''' </summary>
    Public Shared Sub CorrigeTextoModulo(ByVal Texto As String, ByVal IDModulo As Integer, ByVal VersaoWeb As Boolean, Optional ByVal CodigoInterno As Integer = 0)

        Dim SQL As String = ""

        Try

            If CodigoInterno <> 0 Then
                SQL = "UPDATE C_ModuloCurricular SET Designacao = '" & Replace(Texto, "'", "''") & "' WHERE (CodigoInterno = " & CodigoInterno & ") "
            Else
                SQL = "UPDATE C_ModuloCurricular SET Designacao = '" & Replace(Texto, "'", "''") & "' WHERE (PK_ModuloCurricular = " & IDModulo & ") "
            End If

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        Catch ex As Exception
            ' Web callers get the error written to the log and desktop callers see a message box;
            ' in both cases the exception goes no further.
            If VersaoWeb Then
                DAL.ActualizacaoService.EscreveLogErro("Corrige Texto Módulo '" & IDModulo & "'", ex.Message)
            Else
                MsgBox(ex.Message)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites Sigla whatever it currently holds, unlike InsereAbreviaturaDisciplina, which only
    ''' fills empty values.
    ''' </summary>
    Public Shared Sub CorrigeAbreviaturaDisciplina(ByVal Abreviatura As String, ByVal IDDisciplina As Integer, ByVal VersaoWeb As Boolean)

        Dim SQL As String = ""

        Try

            SQL = "UPDATE C_Disciplina SET Sigla = '" & Replace(Abreviatura, "'", "''") & "' WHERE (PK_Disciplina = " & IDDisciplina & ") "

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        Catch ex As Exception
            If VersaoWeb Then
                DAL.ActualizacaoService.EscreveLogErro("Corrige Abreviatura Disciplina '" & IDDisciplina & "'", ex.Message)
            Else
                MsgBox(ex.Message)
            End If

        End Try

    End Sub

    Public Shared Sub CriaPerfil(ByVal ID As Integer, ByVal Perfil As String)

        Dim SQL As String = ""

        SQL = "SELECT PK_Perfil FROM RM_Perfil WHERE (PK_Perfil = " & ID & ") GROUP BY PK_Perfil "

        Try

            ' The check uses ID, and the insert sets PK_Perfil to ID so the same check finds the
            ' new row on later calls.
            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL).Tables(0).Rows.Count = 0 Then

                ' IDENTITY_INSERT is turned on and off within the same batch, so the explicit
                ' PK_Perfil value can be written into the identity column.
                SQL = "SET IDENTITY_INSERT RM_Perfil ON; INSERT INTO RM_Perfil (PK_Perfil, Designacao) VALUES (" & ID & ", '" & Replace(Perfil, "'", "''") & "'); SET IDENTITY_INSERT RM_Perfil OFF; "

                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Merges P_ProfessorSinteses rows that share matricula, line, class, shift offer and
    ''' discipline into one row, concatenating their texts. Nothing here catches exceptions, so a
    ''' failure reaches the caller.
    ''' </summary>
    Public Shared Sub VerificaSituacaoSinteses()

        Dim dt As Date = Date.Now

        ' Returns at once whenever today is on or after the date CDateMinha parses from
        ' "01-01-2009"; only before that does the merge run.
        If dt.Date >= DAL.UtilService.CDateMinha("01-01-2009").Date Then Exit Sub

        Dim dslinhas As System.Data.DataSet
        Dim dsDados As System.Data.DataSet
        Dim SQL As String = ""

        SQL = ""
        ' The CASE expressions turn NULL texts into '', so the CStr and Replace calls in the
        ' update never meet DBNull.
        SQL = "SELECT PK_ProfessorSintese, FK_Professor, FK_Matricula, FK_LinhaMatricula, FK_Turma, FK_OfertaTurno, FK_Disciplina, CASE WHEN (Dificuldade1Periodo IS NULL) THEN '' ELSE Dificuldade1Periodo END AS Dificuldade1Periodo, CASE WHEN (Estrategia1Periodo IS NULL) THEN '' ELSE Estrategia1Periodo END AS Estrategia1Periodo, CASE WHEN (Dificuldade2Periodo IS NULL) THEN '' ELSE Dificuldade2Periodo END AS Dificuldade2Periodo, CASE WHEN (Estrategia2Periodo IS NULL) THEN '' ELSE Estrategia2Periodo END AS Estrategia2Periodo, "
        SQL &= "CASE WHEN (Dificuldade3Periodo IS NULL) THEN '' ELSE Dificuldade3Periodo END AS Dificuldade3Periodo, CASE WHEN (Estrategia3Periodo IS NULL) THEN '' ELSE Estrategia3Periodo END AS Estrategia3Periodo "
        SQL &= "FROM P_ProfessorSinteses "
        SQL &= "ORDER BY PK_ProfessorSintese"

        dslinhas = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        Dim dr As System.Data.DataRow
        ' Holds the keys of rows already deleted in this run, seeded with 0, so a row whose key is
        ' 0 is also skipped.
        Dim linhas As New List(Of Integer)
        linhas.Add(0)

        For Each dr In dslinhas.Tables(0).Rows

            ' dslinhas is a snapshot taken before any deletes, so rows removed earlier in the loop
            ' still appear in it and must be skipped here.
            If Not linhas.Contains(CInt(dr.Item("PK_ProfessorSintese"))) Then

                SQL = ""
                SQL = "SELECT PK_ProfessorSintese "
                SQL &= "FROM P_ProfessorSinteses "
                ' Looks for other rows with the same five keys; FK_Professor is not part of the
                ' match. The HAVING clause excludes the current row itself.
                SQL &= "WHERE (FK_Matricula = " & CInt(dr.Item("FK_Matricula")) & ") AND (FK_LinhaMatricula = " & CInt(dr.Item("FK_LinhaMatricula")) & ") AND (FK_Turma = " & CInt(dr.Item("FK_Turma")) & ") AND (FK_OfertaTurno = " & CInt(dr.Item("FK_OfertaTurno")) & ") AND (FK_Disciplina = " & CInt(dr.Item("FK_Disciplina")) & ") "
                SQL &= "GROUP BY PK_ProfessorSintese "
                SQL &= "HAVING (PK_ProfessorSintese <> " & CInt(dr.Item("PK_ProfessorSintese")) & ")"

                dsDados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

                ' No duplicate means the current row is kept as it is.
                If dsDados.Tables(0).Rows.Count = 0 Then Continue For

                SQL = ""
                SQL = "SELECT PK_ProfessorSintese, FK_Professor, FK_Matricula, FK_LinhaMatricula, FK_Turma, FK_OfertaTurno, FK_Disciplina, CASE WHEN (Dificuldade1Periodo IS NULL) THEN '' ELSE Dificuldade1Periodo END AS Dificuldade1Periodo, CASE WHEN (Estrategia1Periodo IS NULL) THEN '' ELSE Estrategia1Periodo END AS Estrategia1Periodo, CASE WHEN (Dificuldade2Periodo IS NULL) THEN '' ELSE Dificuldade2Periodo END AS Dificuldade2Periodo, CASE WHEN (Estrategia2Periodo IS NULL) THEN '' ELSE Estrategia2Periodo END AS Estrategia2Periodo, "
                SQL &= "CASE WHEN (Dificuldade3Periodo IS NULL) THEN '' ELSE Dificuldade3Periodo END AS Dificuldade3Periodo, CASE WHEN (Estrategia3Periodo IS NULL) THEN '' ELSE Estrategia3Periodo END AS Estrategia3Periodo "
                SQL &= "FROM P_ProfessorSinteses "
                ' Only the first duplicate returned is merged now. For rows A, B and C visited in
                ' that order, A absorbs B and B is deleted. At C the only other match is A, so C
                ' absorbs A's combined text and A is deleted, leaving one row.
                SQL &= "WHERE PK_ProfessorSintese = " & CInt(dsDados.Tables(0).Rows(0).Item(0)) & " "

                Dim dsDet As System.Data.DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                Dim drDet As System.Data.DataRow
                Dim sqlUpdate As String = ""

                For Each drDet In dsDet.Tables(0).Rows

                    sqlUpdate = ""

                    ' Each field becomes the current row's snapshot text, a space, then the
                    ' duplicate's text, so 'x' and 'y' give 'x y' and two empty texts give ' '.
                    sqlUpdate = "UPDATE P_ProfessorSinteses SET Dificuldade1Periodo = '" & Replace(CStr(dr.Item("Dificuldade1Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Dificuldade1Periodo")), "'", "''") & "', Estrategia1Periodo= '" & Replace(CStr(dr.Item("Estrategia1Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Estrategia1Periodo")), "'", "''") & "' "
                    sqlUpdate &= ", Dificuldade2Periodo = '" & Replace(CStr(dr.Item("Dificuldade2Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Dificuldade2Periodo")), "'", "''") & "', Estrategia2Periodo = '" & Replace(CStr(dr.Item("Estrategia2Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Estrategia2Periodo")), "'", "''") & "' "
                    sqlUpdate &= ", Dificuldade3Periodo = '" & Replace(CStr(dr.Item("Dificuldade3Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Dificuldade3Periodo")), "'", "''") & "', Estrategia3Periodo = '" & Replace(CStr(dr.Item("Estrategia3Periodo")), "'", "''") & " " & Replace(CStr(drDet.Item("Estrategia3Periodo")), "'", "''") & "' WHERE (PK_ProfessorSintese = " & CInt(dr.Item("PK_ProfessorSintese")) & ") "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlUpdate)

                    ' Deletes the duplicate only after its text has been copied into the current
                    ' row.
                    sqlUpdate = "DELETE FROM P_ProfessorSinteses WHERE (PK_ProfessorSintese = " & CInt(dsDados.Tables(0).Rows(0).Item(0)) & ")"

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlUpdate)

                    ' Records the deleted key so the outer loop skips its stale snapshot row.
                    linhas.Add(CInt(dsDados.Tables(0).Rows(0).Item(0)))

                Next

            End If

        Next

    End Sub

End Class
