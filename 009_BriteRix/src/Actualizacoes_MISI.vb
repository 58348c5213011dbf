' Brings a school database's MISI-related reference tables and code columns up to date, one shared
' procedure per task, each taking a SubSonic provider name and mostly calling
' DataService.GetInstance for that provider again for every statement it sends. Most procedures
' follow one of two shapes. In the first, they look a key up with Actualizacoes_Funcoes.GetDataSet
' and insert, update or reload only when the key is missing or differs. In the second, they run
' fixed INSERT or UPDATE lists, joined into semicolon-separated batches and sent through
' Actualizacoes_Funcoes.ExecuteSQL. The name-matching procedures copy codes from the catalogue
' tables into C_Disciplina.Cod_MISI and C_Curso.Cod_ME, then apply fixed overrides after the loop
' so that those win. The Verifica procedures insert or reload catalogue rows, and some then call
' the single-row setters in this class to link a local discipline or course to the new code; the
' only state shared between procedures is the database itself.
Imports Microsoft.VisualBasic
Imports SubSonic

''' <summary>
''' The class holds only shared procedures and no fields, so nothing carries over between calls and
''' each procedure can be run on its own; any order that matters comes from what one procedure
''' leaves in the database for another to read.
''' </summary>
Public Class Actualizacoes_MISI

    ''' <summary>
    ''' Fills ID_TipoDocIdent and OutroDocIdent for pupils whose type is NULL or 0. Each document
    ''' column that holds a value overwrites the choice made by the one checked before it, so the
    ''' precedence is Passaporte over Cedula over BI. Example: BI 12345678, empty Cedula and
    ''' Passaporte "P99" give type 3 and "P99"; BI 12345678 alone gives type 1 and "12345678". A row
    ''' with none of the three still gets type 1 and the text "0", which takes it out of the next
    ''' run's selection.
    ''' </summary>
    Public Shared Sub VerificaTipoDocIdentAlunos(ByVal NomeProvider As String)
        ' ###################################################################################
        ' ACTUALIZA OS TIPOS DOCUMENTOS DE IDENTIFICACAO DOS ALUNOS
        ' -----------------------------------------------------------------------------------
        Dim script As String = ""
        ' Reads only untyped rows, so a second run touches just the pupils still at NULL or 0 and
        ' leaves rows already typed alone.
        script = "SELECT PK_IdentAluno, BI, Passaporte, Cedula " & _
                "FROM I_IdentAluno " & _
             "WHERE (ID_TipoDocIdent IS NULL OR ID_TipoDocIdent = 0)"

        ' The whole result is loaded into a DataSet before the loop starts, so the UPDATEs sent
        ' inside the loop do not change the rows being iterated.
        For Each _DataRow_1 As DataRow In Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0).Rows
            ' These are the defaults kept when no document column qualifies: type 1 with the text
            ' "0". The assignment of 1 inside the BI branch therefore changes only OutroDocIdent.
            Dim Id_TipoDocIdent As Integer = 1
            Dim OutroDocIdent As String = "0"
            ' BI goes through CInt, so it counts only when it holds a nonzero number. The DBNull
            ' test comes first because AndAlso stops before CInt would see the null.
            If Not IsDBNull(_DataRow_1("BI")) AndAlso CInt(_DataRow_1("BI")) <> 0 Then
                Id_TipoDocIdent = 1
                OutroDocIdent = CStr(_DataRow_1("BI"))
            End If
            ' Cedula and Passaporte are treated as text. Because of Trim, a value made only of
            ' spaces counts as absent, just like NULL.
            If Not IsDBNull(_DataRow_1("Cedula")) AndAlso Trim(CStr(_DataRow_1("Cedula"))) <> "" Then
                Id_TipoDocIdent = 2
                OutroDocIdent = CStr(_DataRow_1("Cedula"))
            End If
            ' This check comes last, so a non-blank passport wins whatever BI or Cedula hold;
            ' moving it earlier would change which document is stored.
            If Not IsDBNull(_DataRow_1("Passaporte")) AndAlso Trim(CStr(_DataRow_1("Passaporte"))) <> "" Then
                Id_TipoDocIdent = 3
                OutroDocIdent = CStr(_DataRow_1("Passaporte"))
            End If
            ' Single quotes in the chosen document text are doubled so that the value stays one
            ' SQL string literal. For example, O'B is sent as 'O''B'. The type and the key are
            ' numbers and go in unquoted.
            Dim Script_2 As String = "UPDATE I_IdentAluno SET ID_TipoDocIdent = " & Id_TipoDocIdent & ", OutroDocIdent = '" & Replace(OutroDocIdent, "'", "''") & "'" & _
                " WHERE (PK_IdentAluno = " & CInt(_DataRow_1("PK_IdentAluno")) & ")"
            ' Sends one UPDATE per pupil, each on its own call, so rows updated before a failing
            ' statement stay updated.
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script_2)
        Next

    End Sub

    ''' <summary>
    ''' Links every local discipline in C_Disciplina to a code from D_DisciplinasMISI by matching
    ''' NomeExtenso against Disciplina, ignoring letter case. After the loop it applies a fixed list
    ''' of key-to-code assignments, and because that list runs last it replaces whatever the name
    ''' match wrote for the keys it names. The overload with three parameters further down sets the
    ''' code for one discipline only.
    ''' </summary>
    Public Shared Sub ColocaCodigosDisciplinasMISI(ByVal NomeProvider As String)
        Dim _DT_1, _DT_2 As System.Data.DataTable
        ' All columns are read, but the loop uses only NomeExtenso and PK_Disciplina.
        Dim script_1 As String = "SELECT * FROM C_Disciplina"

        ' Rows is read once here; the UPDATEs inside the loop go to the database and do not alter
        ' this table.
        _DT_1 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_1).Tables(0)

        ' Each discipline costs one SELECT, plus one UPDATE when it matches, so the run time grows
        ' with the size of C_Disciplina.
        For Each _DataRow_1 As System.Data.DataRow In _DT_1.Rows
            ' Both sides are upper-cased, with UCase here and the ODBC fn UCASE escape on the
            ' server, so "Matemática" matches "MATEMÁTICA". Apostrophes in the local name become
            ' spaces rather than doubled quotes: "D'Arte" is searched as "D ARTE" and matches only
            ' a catalogue name stored that way. GROUP BY CodDisc returns each distinct code once.
            Dim script_2 As String = "SELECT CodDisc FROM D_DisciplinasMISI WHERE ({ fn UCASE(Disciplina) } = '" & UCase(Replace(CStr(_DataRow_1("NomeExtenso")), "'", " ")) & "') GROUP BY CodDisc"
            _DT_2 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_2).Tables(0)
            ' When nothing matches, Cod_MISI keeps its current value. When several codes share the
            ' name, the code in the first returned row is used.
            If _DT_2.Rows.Count <> 0 Then
                ' Both values go through CInt, so the statement holds plain integers and needs no
                ' quoting.
                Dim script_3 As String = "UPDATE C_Disciplina SET Cod_MISI = " & CInt(_DT_2.Rows(0).Item(0)) & " WHERE (PK_Disciplina = " & CInt(_DataRow_1("PK_Disciplina")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_3)
            End If
        Next

        ' The overrides are joined with "; " into one batch and sent by a single ExecuteSQL call
        ' after the loop. An UPDATE whose key has no row in C_Disciplina affects zero rows and
        ' raises no error.
        script_1 = "UPDATE C_Disciplina SET COd_MISI = 34003 WHERE (PK_Disciplina = 5); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 34002 WHERE (PK_Disciplina = 9); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 86201 WHERE (PK_Disciplina = 33); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 86101 WHERE (PK_Disciplina = 35); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 34522 WHERE (PK_Disciplina = 36); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 52302 WHERE (PK_Disciplina = 57); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 34201 WHERE (PK_Disciplina = 59); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 21208 WHERE (PK_Disciplina = 62); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 52304 WHERE (PK_Disciplina = 74); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 48137 WHERE (PK_Disciplina = 80); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 85201 WHERE (PK_Disciplina = 101); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 21214 WHERE (PK_Disciplina = 103); "
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 34204 WHERE (PK_Disciplina = 116); "
        ' The IN list gives the same code to several disciplines in one statement, here five keys.
        script_1 += "UPDATE C_Disciplina SET COd_MISI = 22202 WHERE (PK_Disciplina IN (118, 119, 120, 121, 122)); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21218 WHERE (PK_Disciplina = 128); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 86102 WHERE (PK_Disciplina = 149); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21222 WHERE (PK_Disciplina = 157); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 52002 WHERE (PK_Disciplina = 159); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21306 WHERE (PK_Disciplina = 161); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58103 WHERE (PK_Disciplina = 163); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58104 WHERE (PK_Disciplina = 168); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21403 WHERE (PK_Disciplina = 180); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21404 WHERE (PK_Disciplina = 203); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21406 WHERE (PK_Disciplina = 205); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21409 WHERE (PK_Disciplina = 208); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 38017 WHERE (PK_Disciplina = 222); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48142 WHERE (PK_Disciplina = 293); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21228 WHERE (PK_Disciplina = 301); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21230 WHERE (PK_Disciplina = 303); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21315 WHERE (PK_Disciplina = 872); "
        ' Two keys share one code. Entries are not in key order, so check the whole list before
        ' adding a key, because a later statement for the same key would win.
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21101 WHERE (PK_Disciplina IN (374, 375)); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48202 WHERE (PK_Disciplina = 393); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48001 WHERE (PK_Disciplina = 437); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54201 WHERE (PK_Disciplina = 443); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 38007 WHERE (PK_Disciplina = 449); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 22305 WHERE (PK_Disciplina = 454); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58203 WHERE (PK_Disciplina = 484); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58107 WHERE (PK_Disciplina = 487); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 72007 WHERE (PK_Disciplina = 500); "

        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21013 WHERE (PK_Disciplina In (514, 515)); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21321 WHERE (PK_Disciplina = 528); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54203 WHERE (PK_Disciplina = 533); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 34302 WHERE (PK_Disciplina = 535); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 34505 WHERE (PK_Disciplina = 547); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 34507 WHERE (PK_Disciplina = 554); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 34703 WHERE (PK_Disciplina = 557); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21264 WHERE (PK_Disciplina = 567); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 14202 WHERE (PK_Disciplina = 584); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58206 WHERE (PK_Disciplina = 589); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 52311 WHERE (PK_Disciplina = 603); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54104 WHERE (PK_Disciplina = 608); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 72502 WHERE (PK_Disciplina = 614); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 81314 WHERE (PK_Disciplina = 636); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 31006 WHERE (PK_Disciplina = 638); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 44202 WHERE (PK_Disciplina = 647); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 81312 WHERE (PK_Disciplina = 665); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48112 WHERE (PK_Disciplina = 676); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21279 WHERE (PK_Disciplina = 699); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58207 WHERE (PK_Disciplina = 712); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58208 WHERE (PK_Disciplina = 713); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58209 WHERE (PK_Disciplina = 714); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58110 WHERE (PK_Disciplina = 717); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48117 WHERE (PK_Disciplina = 720); "
        ' Eight consecutive keys receive one code through a single IN list.
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 34515 WHERE (PK_Disciplina IN (732, 733, 734, 735, 736, 737, 738, 739)); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 22226 WHERE (PK_Disciplina IN (751, 752)); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 86103 WHERE (PK_Disciplina = 758); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 52015 WHERE (PK_Disciplina = 774); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 58210 WHERE (PK_Disciplina IN (781, 808)); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54205 WHERE (PK_Disciplina IN (784, 785, 786, 787)); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 22512 WHERE (PK_Disciplina = 794); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21340 WHERE (PK_Disciplina = 805); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 21104 WHERE (PK_Disciplina = 806); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 48002 WHERE (PK_Disciplina = 810); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54208 WHERE (PK_Disciplina = 812); "
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54306 WHERE (PK_Disciplina = 815); "
        ' The last statement has no trailing "; ". Appending another entry after it needs the
        ' separator added first, or the two statements run together.
        script_1 += "UPDATE C_Disciplina SET Cod_MISI = 54209 WHERE (PK_Disciplina = 820) "
        ' The whole override list runs in one call, after all name matches, so it is the final
        ' writer for every key it lists.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_1)

    End Sub

    ''' <summary>
    ''' Sets a flag column of D_DisciplinasMISI to 'X' on every row with the given CodDisc, unless
    ''' some row with that code already has 'X' there. Coluna is joined into the SQL as a column
    ''' name, so it must be the exact name of a column in that table. Example: for code 21902 with
    ''' two rows, one already marked in the chosen column, the SELECT finds that row and neither row
    ''' changes.
    ''' </summary>
    Public Shared Sub ColocaDisciplinaNaColunaDisciplinasMISI(ByVal NomeProvider As String, ByVal Coluna As String, ByVal CodDisciplina As Integer)
        Dim Ds_IN As System.Data.DataSet

        ' GROUP BY only collapses repeated keys; the caller checks just whether any row comes
        ' back.
        Dim script_select As String = "SELECT PK_DisciplinasMISI FROM D_DisciplinasMISI" & _
        " WHERE (CodDisc = " & CodDisciplina & ") AND (" & Coluna & " = 'X') GROUP BY PK_DisciplinasMISI"
        Ds_IN = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_select)

        ' The UPDATE runs only when no row with that code carries the mark yet.
        If (Ds_IN.Tables(0).Rows.Count = 0) Then
            ' There is no row filter besides CodDisc, so all rows sharing the code get the mark
            ' together.
            Dim script As String = "UPDATE D_DisciplinasMISI SET " & Coluna & " = 'X' WHERE (CodDisc = " & CodDisciplina & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)
        End If
    End Sub

    ''' <summary>
    ''' Overload of the parameterless procedure above that writes one code to one discipline. A key
    ''' with no row updates nothing and raises no error. VerificaNovasDisciplinas calls it after
    ''' inserting a catalogue row, to link the local discipline to the new code.
    ''' </summary>
    Public Shared Sub ColocaCodigosDisciplinasMISI(ByVal NomeProvider As String, ByVal IDDisciplina As Integer, ByVal CodigoMISI As Integer)
        Dim script As String

        ' Both values are integers, so the statement is built by plain concatenation without
        ' quoting.
        script = "UPDATE C_Disciplina SET Cod_MISI = " & CodigoMISI & _
            " WHERE (PK_Disciplina = " & IDDisciplina & ") "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

    End Sub

    ''' <summary>
    ''' Writes into C_Curso.Cod_ME, the same column that ColocaCodigosCursos fills by name.
    ''' VerificaNovosCursosMISI calls it right after inserting a new course code.
    ''' </summary>
    Public Shared Sub ColocaCodigosCursosMISI(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal CodigoMISI As Integer)
        Dim script As String

        ' A PK_Curso with no row updates nothing, so calling this before the course exists has no
        ' effect.
        script = "UPDATE C_Curso SET Cod_ME = " & CodigoMISI & _
            " WHERE (PK_Curso = " & IDCurso & ") "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

    End Sub


    ''' <summary>
    ''' Inserts three fixed rows into D_TipologiaEscolaMISI with codes 1, 2 and 3. Nothing checks
    ''' for existing rows, so a second run adds the three rows again unless a table constraint
    ''' rejects them. Each INSERT is its own call, so a failure on a later one leaves the earlier
    ''' ones in place.
    ''' </summary>
    Public Shared Sub PreencheTabelaTipologiaEcola(ByVal NomeProvider As String)
        Dim Sql_1 As String = ""

        ' The date is sent as dd-MM-yyyy text and read by CONVERT with style 105, which expects
        ' day-month-year with dashes. Only the day is kept, so a run at 14:30 stores that day at
        ' 00:00 in both CreatedOn and ModifiedOn.
        Sql_1 = "INSERT INTO D_TipologiaEscolaMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " & _
            "VALUES (1, 'Escola Pública', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC')"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql_1)

        ' Same statement shape as the first row, with only the code and the description changed.
        Sql_1 = "INSERT INTO D_TipologiaEscolaMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " & _
            "VALUES (2, 'Escola Privada', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC')"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql_1)

        ' The third and last fixed row; adding a type means adding another INSERT and call of this
        ' form.
        Sql_1 = "INSERT INTO D_TipologiaEscolaMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " & _
            "VALUES (3, 'Escola no Estrangeiro', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC')"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql_1)

    End Sub


    ''' <summary>
    ''' Replaces D_EscolasPrivadoMISI when it exists but has no Codigo column: it drops the table,
    ''' creates the new layout and fills it through Actualizacoes_Scripts_EscolasPrivadas. When the
    ''' table is absent, or already has Codigo, nothing happens. Dropping discards every row of the
    ''' old table, so the fill step is the only source of rows afterwards.
    ''' </summary>
    Public Shared Sub VerificaTabelaEscolasPrivadasMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean)
        Dim Sql As String

        ' Both existence checks go through Actualizacoes_Funcoes with the same provider name, so
        ' they inspect the same database the DROP and CREATE act on.
        If Actualizacoes_Funcoes.VerificaExisteTabela("D_EscolasPrivadoMISI", NomeProvider) = True Then
            ' verifica se tem o campo Codigo
            If Actualizacoes_Funcoes.VerificaExisteCampoTabela("D_EscolasPrivadoMISI", "Codigo", NomeProvider) = False Then
                ' não tem
                ' apaga tabela actual
                Sql = ""
                ' The DROP has to come before the CREATE because both use the same table name.
                Sql = "DROP TABLE D_EscolasPrivadoMISI"

                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Cria tabela nova
                Sql = "CREATE TABLE [dbo].[D_EscolasPrivadoMISI] (PK_EscolasPrivadoMISI INT IDENTITY PRIMARY KEY, Codigo VARCHAR(50) NULL, Designacao VARCHAR(255) NULL, DRE VARCHAR(100) NULL)"

                ' The new layout has an IDENTITY primary key numbered by the server and nullable
                ' Codigo, Designacao and DRE text columns; the fill that follows relies on that
                ' layout existing.
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Preenche com Novas Escolas
                Actualizacoes_Scripts_EscolasPrivadas.ColocaEscolasPrivadasNaTabela(NomeProvider)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Hands the creation of the CEF, EFA and professional course tables to
    ''' Actualizacoes_Scripts_CursosCEFEFAPROF, passing on only the provider name.
    ''' </summary>
    Public Shared Sub PreencheTabelaCursosCEF_EFA_Prof(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean)
        ' ###################################################################################
        ' TABELAS CEF, EFA, PROF
        ' -----------------------------------------------------------------------------------
        Actualizacoes_Scripts_CursosCEFEFAPROF.CriaCursos_CEF_EFA_PROF(NomeProvider)


    End Sub

    ''' <summary>
    ''' Links every C_Curso row to a code from D_CursosCEF_EFA_Prof_MEMISI by matching the course
    ''' name, ignoring case and any suffix that starts at " (". It then applies fixed key-to-code
    ''' overrides, which run last and so win over the name match for the keys they list.
    ''' </summary>
    Public Shared Sub ColocaCodigosCursos(ByVal NomeProvider As String)
        Dim _DT_1, _DT_2 As System.Data.DataTable
        Dim script_1 As String = "SELECT * FROM C_Curso"

        ' Loaded once before the loop, so the UPDATEs inside it do not change the rows being
        ' walked.
        _DT_1 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_1).Tables(0)

        ' Each course costs one SELECT, plus one UPDATE when a description matches.
        For Each _DataRow_1 As System.Data.DataRow In _DT_1.Rows
            ' A NULL Nome is skipped. A Nome without " (" is looked up whole. Example:
            ' "Electrónica (Nível 2)" gives "Electrónica", which is looked up as
            ' "ELECTRÓNICA".
            If IsDBNull(_DataRow_1("Nome")) Then Continue For
            ' InStr is 1-based and returns 0 when " (" is absent. The position found is that of
            ' the space, so taking pos-1 characters leaves both the space and the bracket out.
            Dim posParentese As Integer = InStr(CStr(_DataRow_1("Nome")), " (", CompareMethod.Text)
            ' Trim removes any blanks left at either end, so " Nome " and "Nome (x)" are both
            ' looked up as "Nome".
            Dim nomeCurso As String = Trim(If(posParentese > 0, Mid(CStr(_DataRow_1("Nome")), 1, posParentese - 1), CStr(_DataRow_1("Nome"))))
            ' Apostrophes are doubled here, unlike the discipline matcher, which turns them into
            ' spaces, so a course name containing one is compared as written. ORDER BY CodigoMISI
            ' makes row 0 the lowest code when one description maps to several codes.
            Dim script_2 As String = "SELECT CodigoMISI FROM D_CursosCEF_EFA_Prof_MEMISI WHERE ({fn UCASE(Descricao)} = '" & UCase(Replace(nomeCurso, "'", "''")) & "') GROUP BY CodigoMISI ORDER BY CodigoMISI"
            _DT_2 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_2).Tables(0)
            ' With no match Cod_ME keeps its current value, including any value written by an
            ' earlier run.
            If _DT_2.Rows.Count <> 0 Then
                ' The first row is the lowest matching code, because of the ORDER BY in the
                ' lookup.
                Dim script_3 As String = "UPDATE C_Curso SET Cod_ME = " & CInt(_DT_2.Rows(0).Item(0)) & " WHERE (PK_Curso = " & CInt(_DataRow_1("PK_Curso")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_3)
            End If
        Next

        ' Same batching as the discipline overrides: statements joined with "; ", all sent in one
        ' call after the name match. A key with no C_Curso row updates nothing.
        script_1 = "UPDATE C_Curso SET Cod_ME = 225202  WHERE (PK_Curso IN (5214, 5215, 5216)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 840201 WHERE (PK_Curso = 5193); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 212208 WHERE (PK_Curso = 5218); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 212201 WHERE (PK_Curso = 5224); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 212202 WHERE (PK_Curso = 5225); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 212203 WHERE (PK_Curso = 5226); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 212204 WHERE (PK_Curso = 5227); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 215302 WHERE (PK_Curso = 5228); "
        ' One statement assigns a code to five course keys through an IN list.
        script_1 += "UPDATE C_Curso SET Cod_ME = 724201 WHERE (PK_Curso IN (5230, 5231, 5232, 5233, 5234)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 342201 WHERE (PK_Curso IN (5238, 5291)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 582309 WHERE (PK_Curso IN (5178, 5179, 5180)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 582308 WHERE (PK_Curso IN (5175, 5176, 5177)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 542202 WHERE (PK_Curso = 5239); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 521201 WHERE (PK_Curso IN (5195, 5196, 5284)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 214201 WHERE (PK_Curso IN (5242, 5243, 5244, 5289)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 522203 WHERE (PK_Curso IN (5163, 5197, 5198, 5199)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 862201 WHERE (PK_Curso = 5205); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 481203 WHERE (PK_Curso IN (5190, 5287)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 525202 WHERE (PK_Curso IN (5158, 5249, 5250, 5251, 5252)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 213207 WHERE (PK_Curso = 5253); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 621202 WHERE (PK_Curso IN (5152, 5161, 5162)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 521203 WHERE (PK_Curso IN (5258, 5259)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 542205 WHERE (PK_Curso = 5261); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 524202 WHERE (PK_Curso = 5285); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 811202 WHERE (PK_Curso IN (5263, 5264)); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 542206 WHERE (PK_Curso = 5209); "
        script_1 += "UPDATE C_Curso SET Cod_ME = 543203 WHERE (PK_Curso = 5271); "
        ' The final statement has no trailing separator; new entries must add "; " before
        ' themselves.
        script_1 += "UPDATE C_Curso SET Cod_ME = 213209 WHERE (PK_Curso = 5273) "
        ' A single call, so the overrides are the last writers of Cod_ME for the keys listed.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script_1)

    End Sub

    ''' <summary>
    ''' Adds a contract type to D_TipoContratoMEMISI only when no row has that CodME, so repeated
    ''' calls with the same code do nothing. The Descricao of an existing row is never changed, even
    ''' when the argument differs.
    ''' </summary>
    Public Shared Sub InsereNovoTipoContratoME(ByVal NomeProvider As String, ByVal Codigo As Integer, ByVal Descricao As String)
        Dim Script As String = ""

        ' Codigo is an integer, so it goes into the WHERE unquoted.
        Script = "SELECT PK_TipoContratoME FROM D_TipoContratoMEMISI" & _
            " WHERE (CodME = " & Codigo & ")" & _
            " GROUP BY PK_TipoContratoME "

        If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script).Tables(0).Rows.Count = 0 Then
            ' Apostrophes in Descricao are doubled so that they survive inside the quoted literal.
            Script = "INSERT INTO D_TipoContratoMEMISI (CodMe, Descricao) VALUES (" & Codigo & ", '" & Replace(Descricao, "'", "''") & "')"

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        End If

    End Sub

    ''' <summary>
    ''' Inserts a fixed list of course-to-code rows into D_CursosENES in twelve batches of nine to
    ''' eleven INSERTs, each batch sent by one ExecuteSQL call. Nothing checks for existing rows, so
    ''' each run adds the list again unless a constraint rejects it. A failing batch does not undo
    ''' the batches already sent. Pairs are many-to-many: course 5211 gets both '755' and '444', and
    ''' '661' goes to 5230 through 5234.
    ''' </summary>
    Public Shared Sub ColocaRegistosCursosENES(ByVal NomeProvider As String)
        Dim Script As String = ""
        ' CodigoENES is quoted text while FK_Curso is a bare number, so codes keep any letters and
        ' leading characters exactly as written.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5212, '389', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5213, '561', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5215, '464', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5214, '464', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5216, '464', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "

        ' 'S08' here and '508' two statements below are different text values and give different
        ' rows.
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5193, 'S08', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5329, '508', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5328, '511', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5217, '527', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5219, '567', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The first batch ends here with eleven INSERTs; the statement before the call has no
        ' trailing separator.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' Each new batch resets Script with "=" rather than "+=", so statements already sent are
        ' not sent again.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5220, '308', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5160, '755', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        ' Course 5211 appears twice with different codes, so it ends up with two rows in
        ' D_CursosENES.
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5211, '755', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5211, '444', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5222, '396', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5223, '393', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5225, '441', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5228, '363', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5229, '364', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5233, '661', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The second batch; from here on each call carries ten statements, except the last, which
        ' carries nine.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' '661' is given to four more courses here, after 5233 in the previous batch, so five
        ' courses share that code.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5232, '661', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5234, '661', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5230, '661', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5231, '661', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5153, '655', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5235, '375', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5236, '408', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5206, '399', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5171, '384', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5238, '381', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' Batches run in order, so a failure here leaves the first two batches committed by their
        ' own calls.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' Three courses share '406', and the next three share '400'.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5178, '406', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5180, '406', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5179, '406', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5176, '400', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5175, '400', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5177, '400', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        ' Codes starting with S are kept as text, the same as the numeric-looking ones.
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5194, 'S20', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5168, '412', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5239, '317', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5240, '644', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The fourth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' Courses 5195 and 5196 share 'S25'.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5196, 'S25', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5195, 'S25', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5241, '530', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5275, '378', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5244, '380', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5243, '322', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5242, '318', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5246, '418', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5245, '380', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5181, '624', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The fifth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' Each row repeats the same audit values, so all rows from one call carry near-identical
        ' timestamps.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5186, '545', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5182, '424', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5183, '430', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5184, '427', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5185, '544', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5187, '385', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5199, '547', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5198, '547', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5197, '547', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5247, '367', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The sixth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' The pairs 5155/5200 and 5159/5201 each share one code.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5155, '475', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5200, '475', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5159, '435', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5201, '435', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5169, '433', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5156, '350', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5191, '551', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5208, '429', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5204, '353', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5192, '593', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The seventh batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' '325' is given to 5202 in this batch and to 5258 two batches later.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5165, '349', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5205, '442', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5190, '472', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5188, '382', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5151, '351', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5252, '760', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5249, '782', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5250, '785', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5251, '785', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5202, '325', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The eighth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' 5253 and 5254 share '564'.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5172, '347', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5203, '628', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5158, '552', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5189, '383', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5254, '564', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5253, '564', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5255, '650', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5256, '422', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5326, '425', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5157, '316', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The ninth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' 5325 repeats '316', given to 5157 in the previous batch, and 5154 and 5327 share '420'.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5325, '316', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5152, '332', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5161, '334', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5162, '333', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5259, '553', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5258, '325', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5261, '622', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5154, '420', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5327, '420', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5248, '445', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The tenth batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' '547' here is the same code already given to 5197, 5198 and 5199.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5262, '617', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5166, '547', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5263, '340', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5264, '253', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5170, '487', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5265, '468', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5266, '663', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5267, '431', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5268, '356', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5210, '636', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "
        ' The eleventh batch ends.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        ' The last batch has nine statements, three of them with S codes.
        Script = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5209, '768', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5272, '343', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5269, '566', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5270, '337', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5173, 'S50', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5273, '374', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5207, 'S52', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5167, '432', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC'); "
        ' The final statement has no trailing separator, like the last one in every earlier batch.
        Script += "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (5174, 'S53', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC') "

        ' Sends the last batch; nothing is returned or checked after it.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

    End Sub

    ''' <summary>
    ''' Adds a course code to D_CursosCEF_EFA_Prof_MEMISI only when no row has it. Codigo is a
    ''' String but goes into both the WHERE and the VALUES list without quotes, so it must be
    ''' numeric text such as "729202"; an empty string makes both statements invalid SQL.
    ''' </summary>
    Public Shared Sub InsereNovoCursoMISI(ByVal NomeProvider As String, ByVal Codigo As String, ByVal Descricao As String)
        Dim Script As String = ""

        ' The test is only whether any row comes back; GROUP BY just removes repeated keys.
        Script = "SELECT PK_CursoCEF_EFA_Prof_MEMISI FROM D_CursosCEF_EFA_Prof_MEMISI" & _
            " WHERE (CodigoMISI = " & Codigo & ")" & _
            " GROUP BY PK_CursoCEF_EFA_Prof_MEMISI "

        ' An existing code leaves its Descricao unchanged even when the argument differs.
        If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script).Tables(0).Rows.Count = 0 Then
            ' Apostrophes in Descricao are doubled, and Created and Modified get the same moment
            ' and the same audit text.
            Script = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " & _
                "VALUES (" & Codigo & ", '" & Replace(Descricao, "'", "''") & "', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)
        End If

    End Sub


    ''' <summary>
    ''' Writes PodeMexerCodMISI and ParametroDisciplinaMISI for one discipline, but only when the
    ''' discipline exists and its stored flag differs from PodeMexer as a boolean. Example: stored 1
    ''' and PodeMexer 5 are both True, so nothing is written, even if Parametro differs. Stored 0
    ''' and PodeMexer 1 differ, so both columns are updated.
    ''' </summary>
    Public Shared Sub InsereParametroMISIDisciplina(ByVal NomeProvider As String, ByVal IDDisciplina As Integer, ByVal PodeMexer As Integer, ByVal Parametro As String)
        Dim Script As String = ""
        Dim ds As DataSet

        ' Reads the current flag so that an unchanged value costs no UPDATE.
        Script = "SELECT PK_Disciplina, PodeMexerCodMISI FROM C_Disciplina" & _
            " WHERE (PK_Disciplina = " & IDDisciplina & ") GROUP BY PK_Disciplina, PodeMexerCodMISI "
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)
        ' The row count is tested first so that Rows(0) is never read on an empty table. CBool
        ' turns the stored flag into True or False, and PodeMexer <> 0 does the same for the
        ' argument.
        If ds.Tables(0).Rows.Count <> 0 AndAlso CBool(ds.Tables(0).Rows(0).Item(1)) <> (PodeMexer <> 0) Then

            ' PodeMexer is stored as given, for example 5, not reduced to 0 or 1; Parametro has
            ' its apostrophes doubled.
            Script = "UPDATE C_Disciplina SET PodeMexerCodMISI = " & PodeMexer & ", ParametroDisciplinaMISI = '" & Replace(Parametro, "'", "''") & "' WHERE (PK_Disciplina = " & IDDisciplina & ")"

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Script)

        End If

    End Sub

    ''' <summary>
    ''' If no D_EscolasMISI row has the given Cod_Escola, reloads the school list through
    ''' Actualizacoes_Excel.ActualizaEscolasMISI, passing the web flag and site path. One missing
    ''' code triggers the full reload, and a known code skips it. If the reload does not add the
    ''' code, the next call with the same code reloads again.
    ''' </summary>
    Public Shared Sub VerificaEscolasMISI(ByVal NomeProvider As String, ByVal NovoCodigoEscolaMISI As Integer, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        ' The code is an integer, so it goes into the WHERE unquoted.
        Dim script As String = "SELECT PK_EscolaMISI FROM D_EscolasMISI WHERE (Cod_Escola = " & NovoCodigoEscolaMISI & ") GROUP BY PK_EscolaMISI"
        Dim DS As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

        If DS.Tables(0).Rows.Count = 0 Then
            ' Hands VersaoWeb and CaminhoSite to the reload, which uses them; this procedure only
            ' decides whether the reload runs.
            Actualizacoes_Excel.ActualizaEscolasMISI(NomeProvider, VersaoWeb, CaminhoSite)

        End If

    End Sub

    ''' <summary>
    ''' The same pattern for groupings: a missing Cod_Agrupamento in D_AgrupamentosMISI triggers
    ''' Actualizacoes_Excel.ActualizaAgrupamentosMISI, and a known one does nothing.
    ''' </summary>
    Public Shared Sub VerificaAgrupamentosMISI(ByVal NomeProvider As String, ByVal NovoCodigoAgrupamentoMISI As Integer, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        Dim script As String = "SELECT PK_AgrupamentoMISI FROM D_AgrupamentosMISI WHERE (Cod_Agrupamento = " & NovoCodigoAgrupamentoMISI & ") GROUP BY PK_AgrupamentoMISI"
        Dim DS As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

        If DS.Tables(0).Rows.Count = 0 Then
            ' Like the school reload, this runs again on each call for as long as the code stays
            ' absent.
            Actualizacoes_Excel.ActualizaAgrupamentosMISI(NomeProvider, VersaoWeb, CaminhoSite)

        End If

    End Sub

    ''' <summary>
    ''' Inserts a predefined D_DisciplinasMISI row for a code that is not there yet, and for most
    ''' codes links a fixed local discipline to it. novoCodigoDisc goes unquoted into the SELECT, so
    ''' it must be numeric text. A code that already exists, or that has no Case below, leaves
    ''' everything unchanged.
    ''' </summary>
    Public Shared Sub VerificaNovasDisciplinas(ByVal NomeProvider As String, ByVal novoCodigoDisc As String)
        Dim script As String = "SELECT PK_DisciplinasMISI FROM D_DisciplinasMISI WHERE (CodDisc = " & novoCodigoDisc & ") GROUP BY PK_DisciplinasMISI"
        Dim DT As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0)

        ' An existing CodDisc skips the whole Select Case, so the insert and its link run once per
        ' database.
        If DT.Rows.Count = 0 Then
            ' Matched as text, so "21901" selects a Case but " 21901" with a space does not, even
            ' though the SELECT above may find both.
            Select Case novoCodigoDisc
                Case "21901"
                    ' The statement lists 29 columns: 25 code, name and flag columns, then four
                    ' audit columns. Each VALUES list below has to keep the same count and order,
                    ' because the position of the lone 'x' decides which column is flagged.
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (21901, 'Oficina de Espectáculo', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ' Links local discipline 523 to the new code through the three-parameter
                    ' overload. For codes 21902, 21903 and 21904 only the catalogue row is
                    ' inserted, and no C_Disciplina row is linked.
                    ColocaCodigosDisciplinasMISI(NomeProvider, 523, 21901)

                ' Same insert shape as the other cases, with the 'x' placed in a different column
                ' from 21901.
                Case "21902"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (21902, 'Combo', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                Case "21903"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (21903, 'Orquestra de Jazz e Naipe', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                Case "21904"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (21904, 'Técnicas de Improvisação', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                ' Like the cases that follow, this inserts the catalogue row and then links one
                ' fixed local discipline key.
                Case "34224"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (34224, 'Comunicação e Relações Interpessoais', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 889, 34224)

                Case "34532"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (34532, 'Gestão de Instalações Desportivas', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 894, 34532)

                Case "34608"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (34608, 'Terminologia e Codificação', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 843, 34608)

                Case "72009"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (72009, 'Noções de Anat. Fisiologia', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 502, 72009)

                Case "72010"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    ' The VALUES list for 72010 has no 'x' at all, so the new catalogue row has no
                    ' level column flagged.
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (72010, 'Saúde', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ' The link is still made even though no level flag is set.
                    ColocaCodigosDisciplinasMISI(NomeProvider, 659, 72010)

                Case "72011"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (72011, 'Gestão e Organização dos Serviços e Cuidados de Saúde', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 888, 72011)

                Case "81327"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (81327, 'Práticas de Actividades Físicas e Desportivas', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 891, 81327)

                Case "81328"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (81328, 'Organização e Gestão do Desporto', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 892, 81328)

                Case "81329"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (81329, 'Gestão de Programas e Projectos do Desporto', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ColocaCodigosDisciplinasMISI(NomeProvider, 893, 81329)

                Case "86210"
                    script = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos, Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                        "VALUES (86210, 'Higiene, Segurança e Cuidados Gerais', '', '', '', '', '', '', '', '', '', '', '', '', '', '', 'x', '', '', '', '', '', '', '', '', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ' The last Case; any code added later needs its own Case with an insert and,
                    ' when wanted, a link.
                    ColocaCodigosDisciplinasMISI(NomeProvider, 890, 86210)

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Inserts a predefined D_CursosCEF_EFA_Prof_MEMISI row for a course code not yet present;
    ''' 729202 and 813202 then also set Cod_ME on a fixed C_Curso key. novoCodigoCurso goes unquoted
    ''' into the SELECT, so it must be numeric text. Codes already present, or without a Case, cause
    ''' no change.
    ''' </summary>
    Public Shared Sub VerificaNovosCursosMISI(ByVal NomeProvider As String, ByVal novoCodigoCurso As String)
        ' Informações relativas aos certificados do MISI - INCLUIR NOVOS CURSOS NA TABELA
        Dim script As String = "SELECT PK_CursoCEF_EFA_Prof_MEMISI FROM D_CursosCEF_EFA_Prof_MEMISI WHERE (CodigoMISI = " & novoCodigoCurso & ") GROUP BY PK_CursoCEF_EFA_Prof_MEMISI"
        Dim DT As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0)

        ' The existence check means each insert runs at most once per database.
        If DT.Rows.Count = 0 Then
            Select Case novoCodigoCurso
                ' 212212 inserts the catalogue row only; no course is linked to it here.
                Case "212212"
                    script = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                           "VALUES (212212, 'Instrumentista de Jazz', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                Case "729202"
                    script = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                           "VALUES (729202, 'Técnico Auxiliar de Saúde', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ' Links local course 5333 to the new code by writing C_Curso.Cod_ME.
                    ColocaCodigosCursosMISI(NomeProvider, 5333, 729202)

                Case "813202"
                    script = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script & _
                           "VALUES (813202, 'Técnico de Apoio à Gestão Desportiva', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & Date.Now & "',105), 'INOVAR-MIRETEC')")

                    ' The same link for course 5334; a missing course key updates nothing.
                    ColocaCodigosCursosMISI(NomeProvider, 5334, 813202)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Reloads every profession class through Actualizacoes_Scripts_Profissoes when the given class
    ''' code is not in D_ClasseProfissaoMISI. The code is compared as quoted text with apostrophes
    ''' doubled, so "01" and "1" are different codes.
    ''' </summary>
    Public Shared Sub VerificaClasseProfissaoNovosCodigos(ByVal NomeProvider As String, ByVal novoCodigoClasseProfMISI As String)
        ' Informações relativas aos certificados do MISI - ACTUALIZA AS CLASSES DE PROFISSÕES
        Dim script As String = "SELECT PK_ClasseProfissaoMISI FROM D_ClasseProfissaoMISI WHERE (CodClasseProf = '" & Replace(novoCodigoClasseProfMISI, "'", "''") & "') GROUP BY PK_ClasseProfissaoMISI"
        ' Only the presence of a row matters here.
        Dim DT As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0)

        If DT.Rows.Count = 0 Then
            ' A single unknown code triggers the full reload; a known code skips it.
            Actualizacoes_Scripts_Profissoes.ActualizaClassesProfissoes(NomeProvider)

        End If
    End Sub

    ''' <summary>
    ''' Works like the class check above, for D_ProfissaoMISI.CodProf and
    ''' Actualizacoes_Scripts_Profissoes.ActualizaProfissoes.
    ''' </summary>
    Public Shared Sub VerificaProfissoesNovosCodigos(ByVal NomeProvider As String, ByVal novoCodigoProfissaoMISI As String)
        ' Informações relativas aos certificados do MISI - ACTUALIZA AS PROFISSÕES
        Dim script As String = "SELECT PK_ProfissaoMISI FROM D_ProfissaoMISI WHERE (CodProf = '" & Replace(novoCodigoProfissaoMISI, "'", "''") & "') GROUP BY PK_ProfissaoMISI"
        Dim DT As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0)

        If DT.Rows.Count = 0 Then
            ' It is reloaded again on each call for as long as the code stays absent.
            Actualizacoes_Scripts_Profissoes.ActualizaProfissoes(NomeProvider)

        End If
    End Sub

    ''' <summary>
    ''' Merges duplicate professions. It reads every row whose Profissao text occurs more than once,
    ''' and for each CodProf keeps the first row met, archives the others in
    ''' D_Profissao_MISI_Apagada with the kept key, and deletes them. Then it repoints guardians and
    ''' pupils' parent codes from deleted keys to kept ones. Example: PK 10 and PK 11, both CodProf
    ''' 5, give an archive row (11, 10), PK 11 deleted, and references to 11 turned into 10.
    ''' </summary>
    Public Shared Sub RectificaProfissoesDuplicadas(ByVal NomeProvider As String)
        ' --------------------------------------------------------------
        ' PARAMETROS DE CONECCAO COM A BD 
        ' --------------------------------------------------------------
        Dim script As String = ""
        ' This in-memory copy is not refreshed after the DELETEs below, so rows already deleted in
        ' the database still appear in it.
        Dim dt As DataTable
        Dim objectoUtil As New DAL.UtilService

        ' The database name behind NomeProvider. It is needed because the pupil updates run on
        ' another provider's connection and must reach D_Profissao_MISI_Apagada by its three-part
        ' name.
        Dim nome_BD As String = objectoUtil.DaNomeBaseDados(NomeProvider)

        ' Duplicates are found by Profissao text, but the loop below merges rows by CodProf. Rows
        ' with the same text but different CodProf are therefore each kept.
        script = "SELECT PK_ProfissaoMISI, CodProf, Profissao, Classe_id, IDWingaN, IDWingaT " & _
            "FROM D_ProfissaoMisi " & _
            "WHERE Profissao IN ( " & _
            "  SELECT Profissao " & _
            "  FROM D_ProfissaoMISI " & _
            "  GROUP BY Profissao " & _
            "  HAVING COUNT(Profissao) > 1)"
        dt = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script).Tables(0)

        ' With no duplicated Profissao text the procedure ends here, and the remapping steps below
        ' do not run.
        If dt.Rows.Count > 0 Then
            ' Cria um array com valores de Profissões apagadas
            Dim lista_Profissões_apagadas As New Generic.List(Of Integer)
            ' Rows come in the order the SELECT returned them, and the first row met for each
            ' CodProf becomes the survivor.
            For Each dr As DataRow In dt.Rows
                ' The list records which CodProf values are done, so that a row already archived,
                ' which is still in dt, does not become a survivor and archive its own survivor.
                ' CInt means CodProf must hold numeric text.
                If Not lista_Profissões_apagadas.Contains(CInt(dr("CodProf"))) Then
                    ' DataTable.Select filters the in-memory rows, comparing CodProf as a quoted
                    ' string and excluding the survivor's own key.
                    For Each row_apaga As DataRow In dt.Select("CodProf = '" & CStr(dr("CodProf")) & "' AND PK_ProfissaoMISI <> " & CInt(dr("PK_ProfissaoMISI")) & " ")
                        ' The archive row is written before the DELETE, so the link from the
                        ' deleted key to the kept key exists before the row it describes is gone.
                        script = "INSERT INTO D_Profissao_MISI_Apagada (FK_ProfissaoMISI, FK_ProfissaoMISIValido, CodProf, Profissao, Classe_id, IDWingaN, IDWingaT) " & _
                         "VALUES (" & CInt(row_apaga("PK_ProfissaoMISI")) & ", " & CInt(dr("PK_ProfissaoMISI")) & ", '" & Replace(CStr(row_apaga("CodProf")), "'", "''") & "', '" & Replace(CStr(row_apaga("Profissao")), "'", "''") & "', " & CInt(row_apaga("Classe_id")) & ", " & CInt(row_apaga("IDWingaN")) & ", " & CInt(row_apaga("IDWingaT")) & ")"
                        ' Each archive insert is its own call, so a failure later leaves the
                        ' earlier archived and deleted pairs in place.
                        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

                        ' apaga a Profissão no código existente
                        script = "DELETE FROM D_ProfissaoMisi WHERE (PK_ProfissaoMISI = " & CInt(row_apaga("PK_ProfissaoMISI")) & ")"
                        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)
                    Next
                    ' Marks this CodProf as done, after all of its extra rows have been handled.
                    lista_Profissões_apagadas.Add(CInt(dr("CodProf")))
                End If
            Next

            ' Actualiza a tabela do Orgão Sócial encarregado de Educação (EE e NEE
            script = "UPDATE D_EncarregadoEducacao " & _
                "SET D_EncarregadoEducacao.FK_Profissao = D_Profissao_MISI_Apagada.FK_ProfissaoMISIValido " & _
                "FROM D_EncarregadoEducacao INNER JOIN D_Profissao_MISI_Apagada ON D_EncarregadoEducacao.FK_Profissao = D_Profissao_MISI_Apagada.FK_ProfissaoMISI "
            ' The join covers every row of D_Profissao_MISI_Apagada, including rows archived by
            ' earlier runs, so older mappings are applied again as well.
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)

            ' Verifica se existe a tabela de Inscritos Alunos...
            If Actualizacoes_Funcoes.VerificaExisteTabela("Tmp_I_IdentAluno_ProfissoesAlteradas", "SubSonicProviderIdentificacao") = False Then

                ' Existe código com profissoes a mapear e não existe a tabela temporária de Identificação
                ' Significa que temos que actualizar a base de dados com as correspondencias

                ' --------------------------------------------------------------
                ' Actualiza Identificação de Aluno - Profissão Pai
                ' --------------------------------------------------------------
                ' actualiza a tabela de Identificação de Alunos - Profissão PAI
                script = "UPDATE I_IdentAluno SET I_IdentAluno.Codigo_Socio_Pai = " & nome_BD & ".dbo.D_Profissao_MISI_Apagada.FK_ProfissaoMISIValido " & _
                            "FROM I_IdentAluno INNER JOIN " & nome_BD & ".dbo.D_Profissao_MISI_Apagada ON I_IdentAluno.Codigo_Socio_Pai = " & nome_BD & ".dbo.D_Profissao_MISI_Apagada.FK_ProfissaoMISI "

                ' This runs on the identification provider, and the archive table is reached
                ' through nome_BD.dbo; both databases have to be reachable from that one
                ' connection.
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, script, 60000)

                ' --------------------------------------------------------------
                ' Actualiza Identificação de Aluno - Profissão MAE
                ' --------------------------------------------------------------
                ' actualiza a tabela de Identificação de Alunos - Profissão MAE
                script = "UPDATE I_IdentAluno SET I_IdentAluno.Codigo_Socio_Mae = " & nome_BD & ".dbo.D_Profissao_MISI_Apagada.FK_ProfissaoMISIValido " & _
                            "FROM I_IdentAluno INNER JOIN " & nome_BD & ".dbo.D_Profissao_MISI_Apagada ON I_IdentAluno.Codigo_Socio_Mae = " & nome_BD & ".dbo.D_Profissao_MISI_Apagada.FK_ProfissaoMISI "

                ' The same remapping for the mother's code, using the same join and connection.
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, script, 60000)
            End If

        End If

    End Sub

    ''' <summary>
    ''' When the given parish code is not in D_FreguesiasMISI, loads an embedded CSV and inserts
    ''' every usable line of it in one batch, not only the missing code. Lines already present are
    ''' sent again, so the result depends on how the table treats duplicates.
    ''' </summary>
    Public Shared Sub CheckNovasFreguesiasMISI(ByVal NomeProvider As String, ByVal CodFreguesiaParaVerificar As String)
        ' Verifica se a Freguesia já é conhecida e se não existir adiciona
        Dim script As String = ""
        Dim ds As DataSet
        ' verifica se já existe    
        script = "SELECT PK_FreguesiasMISI FROM D_FreguesiasMISI WHERE (CodFreg = '" & Replace(CodFreguesiaParaVerificar, "'", "''") & "') GROUP BY PK_FreguesiasMISI"
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)
        If ds.Tables(0).Rows.Count = 0 Then

            ' Carrega a Base de dados com as Freguesias novas
            Dim Sql_1 As String = ""
            ' The resource is read as one string and split into lines below.
            Dim lista As String = MilaLia.Core.EmbeddedResourceLoader.LoadEmbeddedText("NovasFreguesias_InovarPessoal.csv")
            Dim Valor_1, Valor_2 As String

            Dim linha As String

            ' Lines are split on CR, and LF is then stripped from the code and CR and LF from
            ' the name, so both CR and CRLF endings give the same codes and names.
            For Each linha In lista.Split(vbCr)
                ' Blank or whitespace-only lines are skipped before splitting on ';'.
                If Trim(linha) = "" Then Continue For
                ' Each line is split on ';', and only the first two fields are used; any further
                ' fields are ignored.
                Dim delimitador_tabelas = linha.Split(";"c)
                ' A line with no ';' gives one field and is skipped.
                If delimitador_tabelas.Length > 1 Then
                    ' faz o try catch para ignorar erros
                    Try
                        ' Only LF is stripped from the code, so any spaces around it are kept in
                        ' the stored value.
                        Valor_1 = Replace(delimitador_tabelas(0), Chr(10), "") ' Codigo da RUA
                        ' The name has LF and CR removed and is then trimmed.
                        Valor_2 = Trim(Replace(Replace(delimitador_tabelas(1), Chr(10), ""), Chr(13), "")) ' Descricao da RUA
                        ' Exit Try leaves the Try block without adding a statement, so a line with
                        ' a blank code is skipped and the loop goes on.
                        If Trim(Valor_1) = "" Then Exit Try

                        ' The first statement is written without a leading separator; later ones
                        ' are added with "; " in front.
                        If Trim(Sql_1) = "" Then
                            Sql_1 = "INSERT INTO D_FreguesiasMISI (CodFreg, Freguesia, FreguesiaAscii) VALUES ('" & Replace(Valor_1, "'", "''") & "', '" & Replace(Valor_2, "'", " ") & "', '" & Replace(Valor_2, "'", " ") & "')"
                        Else
                            Sql_1 += "; INSERT INTO D_FreguesiasMISI (CodFreg, Freguesia, FreguesiaAscii) VALUES ('" & Replace(Valor_1, "'", "''") & "', '" & Replace(Valor_2, "'", " ") & "', '" & Replace(Valor_2, "'", " ") & "')"
                        End If

                    Catch ex As Exception
                    End Try
                End If
            Next
            ' When no line gave a statement, nothing is sent.
            If Trim(Sql_1) <> "" Then
                ' The whole file goes in one call, so one failing INSERT in the batch can affect
                ' the rest, depending on how ExecuteSQL and the server handle batch errors.
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql_1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks the given code against NomeProvider's database and, when it is missing, calls
    ''' CheckNovasFreguesiasMISI and then saves a new UniaoFreguesiasMisi.
    ''' </summary>
    Public Shared Sub CheckNovasFreguesiasMISI_V256(ByVal NomeProvider As String, ByVal CodFreguesiaParaVerificar As String)
        ' Verifica se a Freguesia já é conhecida e se não existir adiciona
        Dim script As String = ""
        Dim ds As DataSet
        script = "SELECT PK_FreguesiasMISI FROM D_FreguesiasMISI WHERE (CodFreg = '" & Replace(CodFreguesiaParaVerificar, "'", "''") & "') GROUP BY PK_FreguesiasMISI"
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, script)
        If ds.Tables(0).Rows.Count = 0 Then
            ' The inner call uses its own fixed provider name and code instead of this procedure's
            ' arguments. Whether the CSV is loaded therefore depends on code 010121 being absent
            ' from the SubSonicProvider database, not on CodFreguesiaParaVerificar.
            CheckNovasFreguesiasMISI("SubSonicProvider", "010121")

            ' actualiza tabela de junções
            Dim u As New UniaoFreguesiasMisi()
            ' Runs after the inner call returns, whether or not it inserted anything, and only
            ' when the outer check found the code missing.
            u.Save()

        End If
    End Sub

End Class
