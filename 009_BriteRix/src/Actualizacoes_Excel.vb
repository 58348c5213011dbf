' Imports reference lists (subjects, private schools, course codes, schools and school groupings)
' from files in a MISI_Util folder into the database behind the SubSonic provider named by
' NomeProvider. The folder sits under CaminhoSite when VersaoWeb is True and under the
' executable's folder otherwise. Spreadsheet rows are read by column position through the Jet 4.0
' OLE DB provider, and two web imports instead split a semicolon CSV. Each row becomes one SQL
' statement built as text, with TextoSQL doubling quotes, and is sent through
' Actualizacoes_Funcoes.ExecuteSQL. The Coloca methods insert without checking, the Verifica
' methods skip codes already stored, and the Actualiza methods stage rows in a _TMP table before
' merging.
Imports BriteRix.DAL
Imports System.Text.Encoding
''' <summary>
''' Holds only Shared methods and no fields, so calls share no state. Each method opens and disposes
''' its own spreadsheet connection and fetches the target connection string from
''' SubSonic.DataService again for every statement.
''' </summary>
Public Class Actualizacoes_Excel

    ''**************************************************************************************
    Public Shared Sub ColocaDisciplinasMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        'Variáveis para ligação ao ficheiro EXCEL
        Dim ficheiroEXCEL As String = ""
        ' Copies every row of the Tab_Completa_Disciplinas sheet into D_DisciplinasMISI, then
        ' applies ten fixed CodDisc corrections and adds two columns to C_Disciplina. Nothing
        ' checks for rows already in the table, so a second run inserts each subject again.
        ' VerificaNovasDisciplinasMISI is the variant that looks up CodDisc first. FileExists
        ' tests the exact path with no extension added, so the file on disk must carry exactly
        ' this name.
        Dim conStr As String
        Dim sqlStr As String
        Dim cmd As OleDb.OleDbCommand
        Dim conter As OleDb.OleDbConnection
        ' Readerter is assigned only after Open succeeds. It is closed explicitly on success, and
        ' on failure the Finally disposes the connection instead.
        Dim Readerter As OleDb.OleDbDataReader

        'Variaveis com os valores provenientes do EXCEL
        Dim CodDisc As Integer
        ' The string holders accept numeric cells too: a number arrives as a Double and the
        ' implicit conversion turns it into its text form, so 3 becomes "3".
        Dim Disciplina As String
        Dim TemParametro As String
        Dim Observacoes As String
        Dim PreEscolar As String
        Dim BasReg1C As String
        Dim BasReg2C As String
        Dim BasReg3C As String
        Dim BasRec1C As String
        Dim BasRec2C As String
        Dim BasRec3C As String
        Dim Sec_Regular_CursosGeral As String
        Dim Sec_Regular_CursosCH As String
        Dim Sec_Regular_CursosTecnologicos As String
        Dim Sec_Regular_Artistico As String
        Dim Sec_PlanosProprios As String
        Dim Sec_Profissional As String
        Dim Sec_Recorrente_CursosCH As String
        Dim Sec_Recorrente_CursosTecnologicos As String
        Dim Sec_Recorrente_Artistico As String
        Dim CEF As String
        Dim EFA As String
        Dim Artistico_Musica As String
        Dim Artistico_Danca As String
        Dim CET As String

        ' strSQL holds one INSERT per row; sqlInsertStr, despite its name, holds the UPDATE batch
        ' run after the loop.
        Dim strSQL As String
        Dim sqlInsertStr As String

        ' Web mode appends the relative folder straight onto CaminhoSite, so that argument must
        ' already end with a separator. Desktop mode adds its own backslash after the executable's
        ' folder.
        If VersaoWeb Then
            ficheiroEXCEL = CaminhoSite & "MISI_Util\MISI_Tab_Completa_Disciplinas"
        Else
            ficheiroEXCEL = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_Tab_Completa_Disciplinas"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroEXCEL) = False Then
            ' A missing file is not treated as an error: the method returns without logging and no
            ' table is touched.
            Exit Sub
        End If

        ' Excel 8.0 selects the older binary workbook format. With no HDR setting, Jet takes the
        ' first row as column names and does not return it as data. The Jet 4.0 provider exists
        ' only for 32-bit processes, so Open fails in a 64-bit process.
        conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroEXCEL & ";Extended Properties=Excel 8.0;"
        conter = New OleDb.OleDbConnection(conStr)

        ' The sheet is addressed by its tab name followed by $. A renamed tab makes ExecuteReader
        ' throw, which lands in the Catch.
        sqlStr = "Select * From [Tab_Completa_Disciplinas$]"
        cmd = New OleDb.OleDbCommand(sqlStr, conter)
        Try
            ' Open and ExecuteReader sit inside the Try, so a locked, damaged or wrong-format file
            ' is reported through the Catch rather than thrown to the caller.
            conter.Open()
            Readerter = cmd.ExecuteReader()
            While Readerter.Read()
                ' All 25 holders are reset on every row, so a blank cell yields 0 or an empty
                ' string rather than the previous row's value.
                CodDisc = 0
                Disciplina = ""
                TemParametro = ""
                Observacoes = ""
                PreEscolar = ""
                BasReg1C = ""
                BasReg2C = ""
                BasReg3C = ""
                BasRec1C = ""
                BasRec2C = ""
                BasRec3C = ""
                Sec_Regular_CursosGeral = ""
                Sec_Regular_CursosCH = ""
                Sec_Regular_CursosTecnologicos = ""
                Sec_Regular_Artistico = ""
                Sec_PlanosProprios = ""
                Sec_Profissional = ""
                Sec_Recorrente_CursosCH = ""
                Sec_Recorrente_CursosTecnologicos = ""
                Sec_Recorrente_Artistico = ""
                CEF = ""
                EFA = ""
                Artistico_Musica = ""
                Artistico_Danca = ""
                CET = ""

                ' CodDisc
                If Readerter.GetValue(0) IsNot DBNull.Value Then
                    ' Columns are read by index 0 to 24, not by header, so the sheet's column
                    ' order must match the INSERT column list below. A sheet with fewer than 25
                    ' columns makes GetValue throw on the first row. CodDisc receives the cell
                    ' through late-bound conversion: a numeric cell such as 1234 becomes that
                    ' Integer, while text that is not a number throws and ends the whole import.
                    CodDisc = Readerter.GetValue(0)
                End If

                'Disciplina
                If Readerter.GetValue(1) IsNot DBNull.Value Then
                    ' Jet picks each column's type from the first rows it samples. A cell of
                    ' another type in a mixed column can come back as DBNull, and it is then held
                    ' as empty.
                    Disciplina = Readerter.GetValue(1)
                End If

                ' TemParametro
                If Readerter.GetValue(2) IsNot DBNull.Value Then
                    TemParametro = Readerter.GetValue(2)
                End If

                ' Observacoes
                If Readerter.GetValue(3) IsNot DBNull.Value Then
                    Observacoes = Readerter.GetValue(3)
                End If

                ' PreEscolar
                If Readerter.GetValue(4) IsNot DBNull.Value Then
                    PreEscolar = Readerter.GetValue(4)
                End If

                ' BasReg1C
                If Readerter.GetValue(5) IsNot DBNull.Value Then
                    BasReg1C = Readerter.GetValue(5)
                End If

                '  BasReg2C
                If Readerter.GetValue(6) IsNot DBNull.Value Then
                    BasReg2C = Readerter.GetValue(6)
                End If

                ' BasReg3C
                If Readerter.GetValue(7) IsNot DBNull.Value Then
                    BasReg3C = Readerter.GetValue(7)
                End If

                ' BasRec1C
                If Readerter.GetValue(8) IsNot DBNull.Value Then
                    BasRec1C = Readerter.GetValue(8)
                End If

                ' BasRec2C
                If Readerter.GetValue(9) IsNot DBNull.Value Then
                    BasRec2C = Readerter.GetValue(9)
                End If

                ' BasRec3C
                If Readerter.GetValue(10) IsNot DBNull.Value Then
                    BasRec3C = Readerter.GetValue(10)
                End If

                ' Sec_Regular_CursosGeral
                If Readerter.GetValue(11) IsNot DBNull.Value Then
                    Sec_Regular_CursosGeral = Readerter.GetValue(11)
                End If

                ' Sec_Regular_CursosCH
                If Readerter.GetValue(12) IsNot DBNull.Value Then
                    Sec_Regular_CursosCH = Readerter.GetValue(12)
                End If

                ' Sec_Regular_CursosTecnologicos
                If Readerter.GetValue(13) IsNot DBNull.Value Then
                    Sec_Regular_CursosTecnologicos = Readerter.GetValue(13)
                End If

                ' Sec_Regular_Artistico
                If Readerter.GetValue(14) IsNot DBNull.Value Then
                    Sec_Regular_Artistico = Readerter.GetValue(14)
                End If

                ' Sec_PlanosProprios
                If Readerter.GetValue(15) IsNot DBNull.Value Then
                    Sec_PlanosProprios = Readerter.GetValue(15)
                End If

                ' Sec_Profissional
                If Readerter.GetValue(16) IsNot DBNull.Value Then
                    Sec_Profissional = Readerter.GetValue(16)
                End If

                ' Sec_Recorrente_CursosCH
                If Readerter.GetValue(17) IsNot DBNull.Value Then
                    Sec_Recorrente_CursosCH = Readerter.GetValue(17)
                End If

                ' Sec_Recorrente_CursosTecnologicos
                If Readerter.GetValue(18) IsNot DBNull.Value Then
                    Sec_Recorrente_CursosTecnologicos = Readerter.GetValue(18)
                End If

                ' Sec_Recorrente_Artistico
                If Readerter.GetValue(19) IsNot DBNull.Value Then
                    Sec_Recorrente_Artistico = Readerter.GetValue(19)
                End If

                ' CEF
                If Readerter.GetValue(20) IsNot DBNull.Value Then
                    CEF = Readerter.GetValue(20)
                End If

                ' EFA
                If Readerter.GetValue(21) IsNot DBNull.Value Then
                    EFA = Readerter.GetValue(21)
                End If

                ' Artistico_Musica
                If Readerter.GetValue(22) IsNot DBNull.Value Then
                    Artistico_Musica = Readerter.GetValue(22)
                End If

                ' Artistico_Danca
                If Readerter.GetValue(23) IsNot DBNull.Value Then
                    Artistico_Danca = Readerter.GetValue(23)
                End If

                ' CET
                If Readerter.GetValue(24) IsNot DBNull.Value Then
                    CET = Readerter.GetValue(24)
                End If

                strSQL = ""
                ' The column list is split over two lines. Its order must stay in step with the
                ' VALUES parts built below: 25 sheet values, then the four audit columns.
                strSQL = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos "
                strSQL = strSQL & ", Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                ' CodDisc is written unquoted through CStr, so a blank code goes in as 0. Every
                ' text value is wrapped in quotes after TextoSQL doubles any quote inside it, so
                ' it's is written as 'it''s'.
                strSQL = strSQL & "VALUES (" & CStr(CodDisc) & ", '" & TextoSQL(Disciplina) & "', '" & TextoSQL(TemParametro) & "', '" & TextoSQL(Observacoes) & "', '" & TextoSQL(PreEscolar) & "', '" & TextoSQL(BasReg1C) & "', '" & TextoSQL(BasReg2C) & "', '" & TextoSQL(BasReg3C) & "', '" & TextoSQL(BasRec1C) & "', '" & TextoSQL(BasRec2C) & "', '" & TextoSQL(BasRec3C) & "', '" & TextoSQL(Sec_Regular_CursosGeral) & "', '" & TextoSQL(Sec_Regular_CursosCH) & "', '" & TextoSQL(Sec_Regular_CursosTecnologicos) & "', '" & TextoSQL(Sec_Regular_Artistico) & "', '" & TextoSQL(Sec_PlanosProprios) & "', "
                ' The date is written as dd-MM-yyyy text, and CONVERT style 105 reads exactly that
                ' layout, so the two must change together. The time of day is dropped.
                ' 'INOVAR_MIRETEC' marks rows created by this import, and any filter on it must
                ' use the same spelling.
                strSQL = strSQL & "'" & TextoSQL(Sec_Profissional) & "', '" & TextoSQL(Sec_Recorrente_CursosCH) & "', '" & TextoSQL(Sec_Recorrente_CursosTecnologicos) & "', '" & TextoSQL(Sec_Recorrente_Artistico) & "', '" & TextoSQL(CEF) & "', '" & TextoSQL(EFA) & "', '" & TextoSQL(Artistico_Musica) & "', '" & TextoSQL(Artistico_Danca) & "', '" & TextoSQL(CET) & "', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR_MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR_MIRETEC')"

                ' A row whose subject cell is blank is skipped even if its other cells hold data.
                ' Its statement is still built but never run.
                If Disciplina <> "" Then
                    ' Each row runs as its own statement. If a later row throws, the rows already
                    ' inserted stay in the table and the corrections after the loop are not
                    ' applied.
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
                End If

            End While
            Readerter.Close()

            sqlInsertStr = ""
            ' Ten UPDATE statements joined with semicolons go to the server as one batch. They
            ' match rows by PK_DisciplinasMISI, not by CodDisc, so their effect depends on which
            ' rows hold those keys in this database. A key with no row updates nothing and raises
            ' no error.
            sqlInsertStr = "UPDATE D_DisciplinasMISI SET CodDisc = 72301 WHERE (PK_DisciplinasMISI = 153); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 34303 WHERE (PK_DisciplinasMISI = 214); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 81301 WHERE (PK_DisciplinasMISI = 226); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 52338 WHERE (PK_DisciplinasMISI = 305); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 85102 WHERE (PK_DisciplinasMISI = 476); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 14201 WHERE (PK_DisciplinasMISI = 489); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 44206 WHERE (PK_DisciplinasMISI = 520); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 14202 WHERE (PK_DisciplinasMISI = 567); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 52019 WHERE (PK_DisciplinasMISI = 607); "
            sqlInsertStr = sqlInsertStr & "UPDATE D_DisciplinasMISI SET CodDisc = 85101 WHERE (PK_DisciplinasMISI = 804) "

            ' This batch runs after the reader is closed, and only if the loop finished without an
            ' exception, because an exception jumps straight to the Catch.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlInsertStr)

            ' CriaCampo receives the literal provider name "SubSonicProvider" rather than
            ' NomeProvider. The two coincide only when the caller passes that same name.
            Actualizacoes_Funcoes.CriaCampo("Cod_MISI", "C_Disciplina", "INT NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("PodeMexerCodMISI", "C_Disciplina", "BIT NULL", "SubSonicProvider")

        Catch ex As Exception
            ' Errors are never rethrown. Web mode writes the full exception text to the error log
            ' under this label, and desktop mode shows it in a message box. Either way the caller
            ' cannot tell the failure from success.
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Coloca Disciplinas MISI", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        Finally
            ' Dispose runs on every path that entered the Try, including the error path, and
            ' closes the spreadsheet connection. The early Exit Sub returns before the connection
            ' object exists.
            conter.Dispose()
        End Try
    End Sub

    ''**************************************************************************************
    Public Shared Sub VerificaNovasDisciplinasMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String, ByVal CodigoDiscReferencia As String)
        ' Applies the Tab_Completa_Disciplinas_Update sheet to D_DisciplinasMISI. For each row
        ' with a subject name, it inserts the row when its CodDisc is unknown. When the code is
        ' known, it only rewrites the name and TemParametro of the stored row. A stored row with
        ' CodDisc equal to CodigoDiscReferencia stops the method before the file is read, so once
        ' a run has stored that code, later calls return at once.
        Dim ficheiroEXCEL As String = ""
        Dim strSQL As String = ""
        Dim DsDados As DataSet

        ' CodigoDiscReferencia is pasted in without quotes, so it must be numeric text. This query
        ' runs before the Try, so an exception from it is not caught by this method.
        strSQL = "SELECT PK_DisciplinasMISI FROM D_DisciplinasMISI WHERE (CodDisc = " & CodigoDiscReferencia & ") GROUP BY PK_DisciplinasMISI"
        DsDados = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        ' Example: with CodigoDiscReferencia "500" and a stored row whose CodDisc is 500,
        ' Rows.Count is 1 and nothing else runs, not even the file check.
        If DsDados.Tables(0).Rows.Count > 0 Then
            Exit Sub
        End If

        If VersaoWeb Then
            ' The folder rules are the same as in ColocaDisciplinasMISI; only the file and sheet
            ' names differ.
            ficheiroEXCEL = CaminhoSite & "MISI_Util\MISI_Tab_Completa_Disciplinas_Update"
        Else
            ficheiroEXCEL = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_Tab_Completa_Disciplinas_Update"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroEXCEL) = False Then
            Exit Sub
        End If

        'Variáveis para ligação ao ficheiro EXCEL
        Dim conStr As String
        ' The connection variables are declared after both early exits, so neither exit leaves a
        ' connection to dispose.
        Dim sqlStr As String
        Dim cmd As OleDb.OleDbCommand
        Dim conter As OleDb.OleDbConnection
        Dim Readerter As OleDb.OleDbDataReader

        'Variaveis com os valores provenientes do EXCEL
        Dim CodDisc As Integer
        Dim Disciplina As String
        Dim TemParametro As String
        Dim Observacoes As String
        Dim PreEscolar As String
        Dim BasReg1C As String
        Dim BasReg2C As String
        Dim BasReg3C As String
        Dim BasRec1C As String
        Dim BasRec2C As String
        Dim BasRec3C As String
        Dim Sec_Regular_CursosGeral As String
        Dim Sec_Regular_CursosCH As String
        Dim Sec_Regular_CursosTecnologicos As String
        Dim Sec_Regular_Artistico As String
        Dim Sec_PlanosProprios As String
        Dim Sec_Profissional As String
        Dim Sec_Recorrente_CursosCH As String
        Dim Sec_Recorrente_CursosTecnologicos As String
        Dim Sec_Recorrente_Artistico As String
        Dim CEF As String
        Dim EFA As String
        Dim Artistico_Musica As String
        Dim Artistico_Danca As String
        Dim CET As String

        conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroEXCEL & ";Extended Properties=Excel 8.0;"
        conter = New OleDb.OleDbConnection(conStr)

        ' The update sheet must keep the same 25-column layout as the full table, since each row
        ' is read by the same positions 0 to 24.
        sqlStr = "Select * From [Tab_Completa_Disciplinas_Update$] "
        cmd = New OleDb.OleDbCommand(sqlStr, conter)
        Try
            conter.Open()
            Readerter = cmd.ExecuteReader()
            While Readerter.Read()
                CodDisc = 0
                Disciplina = ""
                TemParametro = ""
                Observacoes = ""
                PreEscolar = ""
                BasReg1C = ""
                BasReg2C = ""
                BasReg3C = ""
                BasRec1C = ""
                BasRec2C = ""
                BasRec3C = ""
                Sec_Regular_CursosGeral = ""
                Sec_Regular_CursosCH = ""
                Sec_Regular_CursosTecnologicos = ""
                Sec_Regular_Artistico = ""
                Sec_PlanosProprios = ""
                Sec_Profissional = ""
                Sec_Recorrente_CursosCH = ""
                Sec_Recorrente_CursosTecnologicos = ""
                Sec_Recorrente_Artistico = ""
                CEF = ""
                EFA = ""
                Artistico_Musica = ""
                Artistico_Danca = ""
                CET = ""

                ' CodDisc
                If Readerter.GetValue(0) IsNot DBNull.Value Then
                    CodDisc = Readerter.GetValue(0)
                End If

                'Disciplina
                If Readerter.GetValue(1) IsNot DBNull.Value Then
                    Disciplina = Readerter.GetValue(1)
                End If

                ' TemParametro
                If Readerter.GetValue(2) IsNot DBNull.Value Then
                    TemParametro = Readerter.GetValue(2)
                End If

                ' Observacoes
                If Readerter.GetValue(3) IsNot DBNull.Value Then
                    Observacoes = Readerter.GetValue(3)
                End If

                ' PreEscolar
                If Readerter.GetValue(4) IsNot DBNull.Value Then
                    PreEscolar = Readerter.GetValue(4)
                End If

                ' BasReg1C
                If Readerter.GetValue(5) IsNot DBNull.Value Then
                    BasReg1C = Readerter.GetValue(5)
                End If

                '  BasReg2C
                If Readerter.GetValue(6) IsNot DBNull.Value Then
                    BasReg2C = Readerter.GetValue(6)
                End If

                ' BasReg3C
                If Readerter.GetValue(7) IsNot DBNull.Value Then
                    BasReg3C = Readerter.GetValue(7)
                End If

                ' BasRec1C
                If Readerter.GetValue(8) IsNot DBNull.Value Then
                    BasRec1C = Readerter.GetValue(8)
                End If

                ' BasRec2C
                If Readerter.GetValue(9) IsNot DBNull.Value Then
                    BasRec2C = Readerter.GetValue(9)
                End If

                ' BasRec3C
                If Readerter.GetValue(10) IsNot DBNull.Value Then
                    BasRec3C = Readerter.GetValue(10)
                End If

                ' Sec_Regular_CursosGeral
                If Readerter.GetValue(11) IsNot DBNull.Value Then
                    Sec_Regular_CursosGeral = Readerter.GetValue(11)
                End If

                ' Sec_Regular_CursosCH
                If Readerter.GetValue(12) IsNot DBNull.Value Then
                    Sec_Regular_CursosCH = Readerter.GetValue(12)
                End If

                ' Sec_Regular_CursosTecnologicos
                If Readerter.GetValue(13) IsNot DBNull.Value Then
                    Sec_Regular_CursosTecnologicos = Readerter.GetValue(13)
                End If

                ' Sec_Regular_Artistico
                If Readerter.GetValue(14) IsNot DBNull.Value Then
                    Sec_Regular_Artistico = Readerter.GetValue(14)
                End If

                ' Sec_PlanosProprios
                If Readerter.GetValue(15) IsNot DBNull.Value Then
                    Sec_PlanosProprios = Readerter.GetValue(15)
                End If

                ' Sec_Profissional
                If Readerter.GetValue(16) IsNot DBNull.Value Then
                    Sec_Profissional = Readerter.GetValue(16)
                End If

                ' Sec_Recorrente_CursosCH
                If Readerter.GetValue(17) IsNot DBNull.Value Then
                    Sec_Recorrente_CursosCH = Readerter.GetValue(17)
                End If

                ' Sec_Recorrente_CursosTecnologicos
                If Readerter.GetValue(18) IsNot DBNull.Value Then
                    Sec_Recorrente_CursosTecnologicos = Readerter.GetValue(18)
                End If

                ' Sec_Recorrente_Artistico
                If Readerter.GetValue(19) IsNot DBNull.Value Then
                    Sec_Recorrente_Artistico = Readerter.GetValue(19)
                End If

                ' CEF
                If Readerter.GetValue(20) IsNot DBNull.Value Then
                    CEF = Readerter.GetValue(20)
                End If

                ' EFA
                If Readerter.GetValue(21) IsNot DBNull.Value Then
                    EFA = Readerter.GetValue(21)
                End If

                ' Artistico_Musica
                If Readerter.GetValue(22) IsNot DBNull.Value Then
                    Artistico_Musica = Readerter.GetValue(22)
                End If

                ' Artistico_Danca
                If Readerter.GetValue(23) IsNot DBNull.Value Then
                    Artistico_Danca = Readerter.GetValue(23)
                End If

                ' CET
                If Readerter.GetValue(24) IsNot DBNull.Value Then
                    CET = Readerter.GetValue(24)
                End If

                ' The lookup runs for every row, including rows skipped below for an empty name. A
                ' blank code cell leaves CodDisc at 0, so such a row is matched against CodDisc =
                ' 0.
                strSQL = "SELECT PK_DisciplinasMISI FROM D_DisciplinasMISI WHERE (CodDisc = " & CStr(CodDisc) & ") GROUP BY PK_DisciplinasMISI"
                DsDados = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

                If Disciplina <> "" Then

                    ' With no matching row the full row is inserted; otherwise only the first
                    ' returned key is updated. GROUP BY without ORDER BY fixes no order, so when
                    ' several rows share a CodDisc, which one gets renamed is not determined.
                    If DsDados.Tables(0).Rows.Count = 0 Then

                        ' This INSERT text is the same as in ColocaDisciplinasMISI, date style and
                        ' CreatedBy marker included, so a change to one must be repeated in the
                        ' other.
                        strSQL = "INSERT INTO D_DisciplinasMISI (CodDisc, Disciplina, TemParametro, Observacoes, PreEscolar, BasReg1C, BasReg2C, BasReg3C, BasRec1C, BasRec2C, BasRec3C, Sec_Regular_CursosGeral, Sec_Regular_CursosCH, Sec_Regular_CursosTecnologicos, Sec_Regular_Artistico, Sec_PlanosProprios, Sec_Profissional, Sec_Recorrente_CursosCH, Sec_Recorrente_CursosTecnologicos "
                        strSQL = strSQL & ", Sec_Recorrente_Artistico, CEF, EFA, Artistico_Musica, Artistico_Danca, CET, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "

                        ' Blank cells go in as empty strings, not NULL, in both the insert and the
                        ' update.
                        strSQL = strSQL & "VALUES (" & CStr(CodDisc) & ", '" & TextoSQL(Disciplina) & "', '" & TextoSQL(TemParametro) & "', '" & TextoSQL(Observacoes) & "', '" & TextoSQL(PreEscolar) & "', '" & TextoSQL(BasReg1C) & "', '" & TextoSQL(BasReg2C) & "', '" & TextoSQL(BasReg3C) & "', '" & TextoSQL(BasRec1C) & "', '" & TextoSQL(BasRec2C) & "', '" & TextoSQL(BasRec3C) & "', '" & TextoSQL(Sec_Regular_CursosGeral) & "', '" & TextoSQL(Sec_Regular_CursosCH) & "', '" & TextoSQL(Sec_Regular_CursosTecnologicos) & "', '" & TextoSQL(Sec_Regular_Artistico) & "', '" & TextoSQL(Sec_PlanosProprios) & "', "
                        strSQL = strSQL & "'" & TextoSQL(Sec_Profissional) & "', '" & TextoSQL(Sec_Recorrente_CursosCH) & "', '" & TextoSQL(Sec_Recorrente_CursosTecnologicos) & "', '" & TextoSQL(Sec_Recorrente_Artistico) & "', '" & TextoSQL(CEF) & "', '" & TextoSQL(EFA) & "', '" & TextoSQL(Artistico_Musica) & "', '" & TextoSQL(Artistico_Danca) & "', '" & TextoSQL(CET) & "', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR_MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR_MIRETEC')"
                    Else
                        ' Only Disciplina and TemParametro are rewritten, and ModifiedOn and
                        ' ModifiedBy are left as they were, so the other sheet columns of an
                        ' existing row keep their stored values. CInt on the key assumes it fits
                        ' in an Int32.
                        strSQL = "UPDATE D_DisciplinasMISI SET Disciplina = '" & TextoSQL(Disciplina) & "', TemParametro = '" & TextoSQL(TemParametro) & "' WHERE (PK_DisciplinasMISI = " & CStr(CInt(DsDados.Tables(0).Rows(0).Item(0))) & ")"
                    End If

                    ' Statements run one at a time, so a row inserted here is visible to the
                    ' lookup for a later sheet row with the same CodDisc. That later row takes the
                    ' update branch instead of inserting a duplicate.
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

                End If

            End While
            Readerter.Close()

        Catch ex As Exception
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Verifica Novas Disciplinas MISI", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        Finally
            conter.Dispose()
        End Try
    End Sub

    ''**************************************************************************************
    ''**************************************************************************************
    Public Shared Sub ColocaEscolasPrivadasMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        'Variáveis para ligação ao ficheiro EXCEL
        Dim ficheiroEXCEL As String = ""
        ' Inserts every row of the MISI_EscolasPrivadas sheet into D_EscolasPrivadoMISI as text,
        ' with the code padded to seven characters. No row is skipped and none is checked against
        ' the table, so repeated runs add the same schools again.
        Dim conStr As String
        Dim sqlStr As String
        Dim cmd As OleDb.OleDbCommand
        Dim conter As OleDb.OleDbConnection
        Dim Readerter As OleDb.OleDbDataReader

        'Variaveis com os valores provenientes do EXCEL
        Dim VCodigo As String
        Dim VDesignacao As String
        Dim VDRE As String

        'Variaveis auxiliares
        Dim TamanhoString As Integer
        ' i is only the counter for the zero padding; TamanhoString is the code's length before
        ' padding.
        Dim i As Integer
        Dim strSQL As String

        If VersaoWeb Then
            ficheiroEXCEL = CaminhoSite & "MISI_Util\MISI_EscolasPrivadas"
        Else
            ficheiroEXCEL = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_EscolasPrivadas"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroEXCEL) = False Then
            Exit Sub
        End If

        conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroEXCEL & ";Extended Properties=Excel 8.0;"
        conter = New OleDb.OleDbConnection(conStr)

        sqlStr = "Select * From [MISI_EscolasPrivadas$]"
        cmd = New OleDb.OleDbCommand(sqlStr, conter)
        Try
            conter.Open()
            Readerter = cmd.ExecuteReader()
            While Readerter.Read()
                VCodigo = ""
                VDesignacao = ""
                VDRE = ""

                ' VCodigo
                If Readerter.GetValue(0) IsNot DBNull.Value Then
                    ' A numeric code cell arrives as a Double and becomes its shortest text, so
                    ' leading zeros shown in Excel are lost here. The padding below restores them.
                    VCodigo = Readerter.GetValue(0)
                End If

                'VDesignacao
                If Readerter.GetValue(1) IsNot DBNull.Value Then
                    VDesignacao = Readerter.GetValue(1)
                End If

                ' VDRE
                If Readerter.GetValue(2) IsNot DBNull.Value Then
                    VDRE = Readerter.GetValue(2)
                End If

                'VCodigo deve ter um tamanho fixo, entao acrescenta-se zeros onde for preciso
                TamanhoString = VCodigo.Length
                ' Prepends one zero for each character short of seven. "12345" (length 5) runs the
                ' loop for i = 6 and 7 and gives "0012345". A code of seven or more characters is
                ' left as is, never cut, and an empty code becomes "0000000".
                For i = (TamanhoString + 1) To 7
                    VCodigo = "0" & VCodigo
                Next i

                strSQL = ""
                ' All three values are quoted, so Codigo is stored as text and keeps its padded
                ' form.
                strSQL = "INSERT INTO D_EscolasPrivadoMISI (Codigo, Designacao, DRE) VALUES ('" & TextoSQL(VCodigo) & "', '" & TextoSQL(VDesignacao) & "', '" & TextoSQL(VDRE) & "')"

                ' Each insert runs alone. An exception on one row ends the loop and leaves earlier
                ' rows in place.
                Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
            End While
            Readerter.Close()

        Catch ex As Exception
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Coloca Escolas Privadas MISI", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        Finally
            conter.Dispose()
        End Try
    End Sub

    ''**************************************************************************************
    ''************************************************************************************** 
    Public Shared Sub ColocaCursosCEF_EFA_Prof_MISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        'Variáveis para ligação ao ficheiro EXCEL
        Dim ficheiroEXCEL As String = ""
        ' Inserts every row of the MISI_CursosCEF_EFA_Prof sheet into D_CursosCEF_EFA_Prof_MEMISI
        ' with no lookup, so a second run stores every course twice.
        ' VerificaNovosCursosCEF_EFA_Prof_MISI reads the same file and inserts only codes not yet
        ' stored.
        Dim conStr As String
        Dim sqlStr As String
        Dim cmd As OleDb.OleDbCommand
        Dim conter As OleDb.OleDbConnection
        Dim Readerter As OleDb.OleDbDataReader

        'Variaveis com os valores provenientes do EXCEL
        Dim VCodCurso As String
        Dim VNome As String

        'Variaveis auxiliares
        Dim strSQL As String

        If VersaoWeb Then
            ficheiroEXCEL = CaminhoSite & "MISI_Util\MISI_CursosCEF_EFA_Prof"
        Else
            ficheiroEXCEL = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_CursosCEF_EFA_Prof"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroEXCEL) = False Then
            Exit Sub
        End If

        conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroEXCEL & ";Extended Properties=Excel 8.0;"
        conter = New OleDb.OleDbConnection(conStr)

        sqlStr = "Select * From [MISI_CursosCEF_EFA_Prof$]"
        cmd = New OleDb.OleDbCommand(sqlStr, conter)

        Try
            conter.Open()
            Readerter = cmd.ExecuteReader()
            While Readerter.Read()
                VCodCurso = ""
                VNome = ""

                ' VCodCurso
                If Readerter.GetValue(0) IsNot DBNull.Value Then
                    ' A numeric course cell becomes text here and is later written unquoted, so it
                    ' reaches SQL as a number: 101 in the sheet appears as 101 in the VALUES list.
                    VCodCurso = Readerter.GetValue(0)
                End If

                'VNome
                If Readerter.GetValue(1) IsNot DBNull.Value Then
                    ' An empty name does not skip the row here; the row is inserted with an empty
                    ' Descricao.
                    VNome = Readerter.GetValue(1)
                End If

                strSQL = ""
                ' VCodCurso goes in unquoted. An empty or non-numeric code cell produces invalid
                ' SQL, which stops the loop at that row. Rows inserted before it stay, and
                ' CreatedBy here is spelled with a hyphen, 'INOVAR-MIRETEC'.
                strSQL = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & VCodCurso & ", '" & TextoSQL(VNome) & "', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'INOVAR-MIRETEC')"

                Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
            End While
            Readerter.Close()

        Catch ex As Exception
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Coloca Cursos CEF, EFA, e PROF. MISI", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        Finally
            conter.Dispose()
        End Try
    End Sub

    ''**************************************************************************************
    ''**************************************************************************************
    Public Shared Sub VerificaNovosCursosCEF_EFA_Prof_MISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        ' Adds to D_CursosCEF_EFA_Prof_MEMISI only those courses of the MISI_CursosCEF_EFA_Prof
        ' sheet whose code is not stored yet. It first reads all stored codes into a list, lets
        ' Jet filter the sheet with NOT IN that list, then checks each remaining row against the
        ' table again before inserting.
        Dim ficheiroEXCEL As String = ""
        Dim DsDados As DataSet
        Dim Drow As DataRow
        ' The list starts with -1 so it is never empty. With no stored courses it becomes "(-1)",
        ' which is valid SQL, whereas "()" would not parse. The -1 is harmless only while no sheet
        ' code equals -1.
        Dim sqlConditionStr As String = "(-1"

        'Variáveis para ligação ao ficheiro EXCEL
        Dim conStr As String
        Dim sqlStr As String
        Dim cmd As OleDb.OleDbCommand
        Dim conter As OleDb.OleDbConnection
        Dim Readerter As OleDb.OleDbDataReader

        'Variaveis com os valores provenientes do EXCEL
        Dim VCodCurso As String
        Dim VNome As String

        'Variaveis auxiliares
        Dim strSQL As String = ""

        If VersaoWeb Then
            ficheiroEXCEL = CaminhoSite & "MISI_Util\MISI_CursosCEF_EFA_Prof"
        Else
            ficheiroEXCEL = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_CursosCEF_EFA_Prof"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroEXCEL) = False Then
            Exit Sub
        End If

        'Obtem os cursos existentes na BD, para insercao no bloco da condição
        strSQL = "SELECT CodigoMISI FROM D_CursosCEF_EFA_Prof_MEMISI "
        ' This read and the list building run before the Try, so a failure in them is not logged
        ' by this method. A NULL CodigoMISI in the table makes CStr throw in the loop below.
        DsDados = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        For Each Drow In DsDados.Tables(0).Rows
            ' Example: stored codes 10 and 20 grow the list to "(-1, 10, 20", and the closing
            ' parenthesis below makes it "(-1, 10, 20)". The codes go in unquoted, so Jet compares
            ' them as numbers with the sheet column.
            sqlConditionStr = sqlConditionStr & ", " & CStr(Drow("CodigoMISI")) & ""
        Next

        sqlConditionStr = sqlConditionStr & ")"

        'Obtem o Excel a inserir Code & Descrição vindos do MISI Update Profissionais
        conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroEXCEL & ";Extended Properties=Excel 8.0;"
        ' The connection is created outside the Try but opened inside it, so the Finally always
        ' has an object to dispose.
        conter = New OleDb.OleDbConnection(conStr)

        ' Jet applies the filter to the sheet, so the first row must hold a header named CodCurso.
        ' A row whose CodCurso cell is empty reads as NULL, and NULL NOT IN (...) is not true, so
        ' the filter drops such rows.
        sqlStr = "Select * From [MISI_CursosCEF_EFA_Prof$] WHERE ([CodCurso] NOT IN " & sqlConditionStr & ")"
        cmd = New OleDb.OleDbCommand(sqlStr, conter)

        Try
            conter.Open()
            Readerter = cmd.ExecuteReader()
            While Readerter.Read()
                VCodCurso = ""
                VNome = ""

                ' VCodCurso
                If Readerter.GetValue(0) IsNot DBNull.Value Then
                    VCodCurso = Readerter.GetValue(0)
                End If

                'VNome
                If Readerter.GetValue(1) IsNot DBNull.Value Then
                    VNome = Readerter.GetValue(1)
                End If

                ' The table is checked again for each row because the list was built only once,
                ' before the loop. If the sheet holds the same code twice, the first copy is
                ' inserted and the second finds it here and is skipped.
                strSQL = "SELECT PK_CursoCEF_EFA_Prof_MEMISI FROM D_CursosCEF_EFA_Prof_MEMISI WHERE (CodigoMISI = " & VCodCurso & ") GROUP BY PK_CursoCEF_EFA_Prof_MEMISI"
                DsDados = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

                ' A blank name cell skips the row and leaves that code unstored, so a later run
                ' tries it again.
                If DsDados.Tables(0).Rows.Count = 0 And VNome <> "" Then
                    strSQL = "INSERT INTO D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & VCodCurso & ", '" & TextoSQL(VNome) & "', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "', 105), 'INOVAR-MIRETEC')"
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
                End If
            End While
            Readerter.Close()

        Catch ex As Exception
            If VersaoWeb Then
                ' The log label is the same as in ColocaCursosCEF_EFA_Prof_MISI, so entries from
                ' the two methods read alike.
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Coloca Cursos CEF, EFA, e PROF. MISI", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        Finally
            conter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Brings D_EscolasMISI in line with the school list by loading it into D_EscolasMISI_TMP and
    ''' then running UPDATE, INSERT, DELETE and DROP against the two tables. Desktop mode fills the
    ''' staging table from the MISI_Escolas sheet through Jet, and web mode reads a
    ''' semicolon-separated CSV instead. Schools absent from the staged list are deleted, so an
    ''' incomplete staging table removes stored rows.
    ''' </summary>
    Public Shared Sub ActualizaEscolasMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        Dim ficheiroCVS As String = ""
        Dim Conteudo As String

        Dim VCod_Escola As String, VAgrup_ID As String, VNome As String, VSede As String, VFreguesia As String
        Dim LinhasDadosArray() As String
        Dim DadosLinhasArray() As String
        Dim StrSQL As String = ""

        Dim StringEscola As String = ""

        ' UtilDAL is used only for FazTextoSQL, applied to the value that goes into Nome; the
        ' other text values use the local TextoSQL.
        Dim UtilDAL As UtilService = New UtilService()


        'Se a tabela nao existe nesta BD, tem que ser criada
        If Actualizacoes_Funcoes.VerificaExisteTabela("D_EscolasMISI_TMP", NomeProvider) = False Then
            ' Cod_Escola and Agrup_ID are INT, so the unquoted values pasted into the inserts
            ' below must be whole numbers. The table is created only when absent. If an earlier
            ' run stopped before the DROP, its rows are still there and are merged again along
            ' with the new ones.
            StrSQL = "CREATE TABLE [dbo].[D_EscolasMISI_TMP] (Cod_Escola INT NULL, Agrup_ID INT NULL, Nome VARCHAR(255) NULL, Sede VARCHAR(50) NULL, Freguesia VARCHAR(50) NULL)"
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
        End If

        If VersaoWeb Then
            ' The two modes read different files: a .csv under CaminhoSite for web, and an
            ' extensionless name under the executable folder for desktop, which is opened as a
            ' workbook.
            ficheiroCVS = CaminhoSite & "MISI_Util\Escolas20112012.csv"
        Else
            ficheiroCVS = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_Escolas"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroCVS) = False Then
            ' This return comes after the staging table may have been created, so a missing file
            ' can leave an empty D_EscolasMISI_TMP behind. The merge does not run, so
            ' D_EscolasMISI stays unchanged.
            Exit Sub
        End If

        ' This workbook branch runs only on desktop. With VersaoWeb True, the Else branch parses
        ' the CSV.
        If VersaoWeb <> True Then 'DESATIVADO A PEDIDO.

            'Variáveis para ligação ao ficheiro EXCEL
            Dim conStr As String
            Dim sqlStr As String
            Dim cmd As OleDb.OleDbCommand
            Dim conter As OleDb.OleDbConnection
            Dim Readerter As OleDb.OleDbDataReader

            ' In desktop mode ficheiroCVS names the MISI_Escolas workbook, so it is opened with
            ' the Excel driver despite the variable's name.
            conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroCVS & ";Extended Properties=Excel 8.0;"
            conter = New OleDb.OleDbConnection(conStr)

            sqlStr = "Select * From [MISI_Escolas$]"
            cmd = New OleDb.OleDbCommand(sqlStr, conter)
            Try
                conter.Open()
                Readerter = cmd.ExecuteReader()
                While Readerter.Read()
                    VCod_Escola = ""
                    VAgrup_ID = ""
                    VSede = ""
                    VFreguesia = ""
                    VNome = ""

                    ' VCod_Escola
                    If Readerter.GetValue(0) IsNot DBNull.Value Then
                        ' Sheet columns are taken by position: 0 is the school code, 1 the
                        ' grouping id, and 2, 3 and 4 go into VSede, VFreguesia and VNome.
                        VCod_Escola = Readerter.GetValue(0)
                    End If

                    'VAgrup_ID
                    If Readerter.GetValue(1) IsNot DBNull.Value Then
                        VAgrup_ID = Readerter.GetValue(1)
                    End If

                    ' VSede
                    If Readerter.GetValue(2) IsNot DBNull.Value Then
                        VSede = Readerter.GetValue(2)
                    End If

                    ' VFreguesia
                    If Readerter.GetValue(3) IsNot DBNull.Value Then
                        VFreguesia = Readerter.GetValue(3)
                    End If

                    ' VNome
                    If Readerter.GetValue(4) IsNot DBNull.Value Then
                        VNome = Readerter.GetValue(4)
                    End If

                    'Se o codigo da escola é válido, insere a linha.
                    If VCod_Escola <> "" Then
                        'Se o ID_Agrupamento vem a branco, é porque existe uma nota na coluna D (formato TEXTO)
                        'Nesses casos só VCod_Escola e VSede são válidos e tem que se omitir VAgrup_ID para funcionar no SQL
                        If VAgrup_ID = "" Then
                            ' Values are positional: the value held in VSede goes to Nome,
                            ' VFreguesia to Sede and VNome to Freguesia. Cod_Escola is unquoted
                            ' and must be numeric.
                            StringEscola = "INSERT INTO D_EscolasMISI_TMP (Cod_Escola, Nome, Sede, Freguesia) VALUES (" & VCod_Escola & ", '" & UtilDAL.FazTextoSQL(VSede) & "', '" & TextoSQL(VFreguesia) & "', '" & TextoSQL(VNome) & "')"
                        Else
                            ' Agrup_ID is pasted unquoted next to the code, so a non-numeric
                            ' grouping cell makes this insert fail and ends the import through the
                            ' Catch.
                            StringEscola = "INSERT INTO D_EscolasMISI_TMP (Cod_Escola, Agrup_ID, Nome, Sede, Freguesia) VALUES (" & VCod_Escola & ", " & VAgrup_ID & ", '" & UtilDAL.FazTextoSQL(VSede) & "', '" & TextoSQL(VFreguesia) & "', '" & TextoSQL(VNome) & "')"
                        End If
                        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)
                    End If


                End While
                Readerter.Close()

            Catch ex As Exception
                If VersaoWeb Then
                    BriteRix.DAL.ActualizacaoService.EscreveLogErro("Actualiza Escolas MISI - Excel", ex.ToString)
                Else
                    MsgBox(ex.ToString)
                End If
                ' Returning here skips the merge, so a failed sheet read never deletes schools.
                ' The staging table keeps whatever rows were inserted before the error.
                Exit Sub
            Finally
                conter.Dispose()

            End Try 'DESATIVADO A PEDIDO. Para reactivar, remover a linha do IF antes do TRY, e a linha do END IF a seguir ao FINALLY


        Else
            'Porque o modo EXCEL anterior não funciona em Produção (Servidor Web) vamos usar estritamente o CSV

            Conteudo = FileIO.FileSystem.ReadAllText(ficheiroCVS, UTF7)
            ' Splitting on CR alone leaves the LF of each CRLF pair at the start of the next
            ' piece: "1;2\r\n3;4\r\n" gives "1;2", "\n3;4" and "\n". VB's Trim removes only
            ' spaces, so the lone "\n" is caught by the Length = 1 test. The leading LF of "\n3;4"
            ' stays in the first field, where SQL treats it as whitespace around the unquoted
            ' number.
            LinhasDadosArray = Conteudo.Split(vbCr)  'Funciona também para vbCrlf
            ' ReadAllText decodes the file with the UTF7 encoding brought in by Imports
            ' System.Text.Encoding, so accented names come out as written only if the file uses
            ' that encoding.
            For Each row As String In LinhasDadosArray
                If Trim(row) = "" Or row.Length = 1 Then Continue For

                ' Each line must have at least five ';'-separated fields, because indexes 0 to 4
                ' are read without a length check. A shorter line throws IndexOutOfRangeException,
                ' and since this loop is outside any Try, the exception leaves the method and the
                ' merge does not run. Split ignores quoting, so a semicolon inside a field shifts
                ' the later fields.
                DadosLinhasArray = Split(row, ";")
                'Reset das variáveis
                VCod_Escola = ""
                VAgrup_ID = ""
                VSede = ""
                VFreguesia = ""
                VNome = ""

                If Trim(DadosLinhasArray(0)) <> "" Then VCod_Escola = DadosLinhasArray(0)
                If Trim(DadosLinhasArray(1)) <> "" Then VAgrup_ID = DadosLinhasArray(1)
                ' Only this field has CR and LF stripped; the other fields keep any embedded line
                ' breaks.
                If Trim(DadosLinhasArray(2)) <> "" Then VSede = Replace(Replace(DadosLinhasArray(2), vbLf, ""), vbCr, "") 'Por causa das notas na celulas que são importadas com Cr ou Lf
                If Trim(DadosLinhasArray(3)) <> "" Then VFreguesia = DadosLinhasArray(3)
                If Trim(DadosLinhasArray(4)) <> "" Then VNome = DadosLinhasArray(4)

                If VCod_Escola <> "" Then
                    'Se o ID_Agrupamento vem a branco, é porque existe uma nota na coluna D (formato TEXTO)
                    'Nesses casos só VCod_Escola e VSede são válidos e tem que se omitir VAgrup_ID para funcionar no SQL
                    If VAgrup_ID = "" Then
                        ' Same positional mapping as the sheet branch: field 2 goes into Nome,
                        ' field 3 into Sede and field 4 into Freguesia.
                        StringEscola = "INSERT INTO D_EscolasMISI_TMP (Cod_Escola, Nome, Sede, Freguesia) VALUES (" & VCod_Escola & ", '" & UtilDAL.FazTextoSQL(VSede) & "', '" & TextoSQL(VFreguesia) & "', '" & TextoSQL(VNome) & "')"
                    Else
                        StringEscola = "INSERT INTO D_EscolasMISI_TMP (Cod_Escola, Agrup_ID, Nome, Sede, Freguesia) VALUES (" & VCod_Escola & ", " & VAgrup_ID & ", '" & UtilDAL.FazTextoSQL(VSede) & "', '" & TextoSQL(VFreguesia) & "', '" & TextoSQL(VNome) & "')"
                    End If
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)
                End If
            Next

        End If

        ' The merge runs only after the staging table has been loaded, and its order matters.
        ' UPDATE refreshes schools present in both tables, INSERT adds codes absent from
        ' D_EscolasMISI, and DELETE removes codes absent from the staging table. DROP comes last
        ' because the DELETE still needs the staging rows.
        Try
            'UPDATE:
            StringEscola = "UPDATE D_EscolasMISI SET D_EscolasMISI.Agrup_ID = D_EscolasMISI_TMP.Agrup_ID, D_EscolasMISI.Nome = D_EscolasMISI_TMP.Nome, D_EscolasMISI.Sede = D_EscolasMISI_TMP.Sede, D_EscolasMISI.Freguesia = D_EscolasMISI_TMP.Freguesia FROM D_EscolasMISI INNER JOIN D_EscolasMISI_TMP ON D_EscolasMISI.Cod_Escola = D_EscolasMISI_TMP.Cod_Escola "
            ' UPDATE with FROM and INNER JOIN is T-SQL syntax. If the staging table holds the same
            ' code twice, the row used for the update is picked with no fixed rule.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)

            'INSERT: Apenas as escolas que não existem na tabela
            StringEscola = "INSERT INTO D_EscolasMISI (Cod_Escola, Agrup_ID, Nome, Sede, Freguesia) SELECT Cod_Escola, Agrup_ID, Nome, Sede, Freguesia FROM D_EscolasMISI_TMP WHERE (Cod_Escola NOT IN (SELECT Cod_Escola FROM D_EscolasMISI))"
            ' NOT IN looks only at the target table, so a code staged twice is inserted twice.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)

            'DELETE: Apagar as escolas que não são da listagem oficial
            StringEscola = "DELETE FROM D_EscolasMISI WHERE (Cod_Escola NOT IN (SELECT Cod_Escola FROM D_EscolasMISI_TMP))"
            ' Example: with an empty staging table the subquery returns no rows, every Cod_Escola
            ' is NOT IN it, and all schools are deleted. A NULL Cod_Escola in the staging table
            ' would make NOT IN match no row and delete nothing. The loaders above stage only rows
            ' whose code is non-empty.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)

            'DROP: Apagar a tabela temporária
            StringEscola = "DROP TABLE D_EscolasMISI_TMP"
            ' If any of the three statements before this throws, the Catch is reached before the
            ' DROP, and the staging table survives into the next run with its rows.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringEscola)

        Catch ex As Exception
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Actualiza Escolas MISI - SQL", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same staging pattern as ActualizaEscolasMISI for school groupings, with
    ''' D_AgrupamentosMISI_TMP holding only a code and a name. The merge refreshes names, adds new
    ''' codes, deletes codes not in the list and drops the staging table.
    ''' </summary>
    Public Shared Sub ActualizaAgrupamentosMISI(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean, ByVal CaminhoSite As String)
        Dim ficheiroCVS As String = ""
        Dim Conteudo As String

        Dim VCod_Agrupamento As String, VNome_Agrupamento As String
        Dim LinhasDadosArray() As String
        Dim DadosLinhasArray() As String
        Dim StrSQL As String = ""

        Dim StringAgrupamentos As String = ""

        Dim UtilDAL As UtilService = New UtilService()


        'Se a tabela nao existe nesta BD, tem que ser criada
        If Actualizacoes_Funcoes.VerificaExisteTabela("D_AgrupamentosMISI_TMP", NomeProvider) = False Then
            ' Cod_Agrupamento is INT, so the code from the file is written unquoted and must be
            ' numeric.
            StrSQL = "CREATE TABLE [dbo].[D_AgrupamentosMISI_TMP] (Cod_Agrupamento INT NULL, Nome_Agrupamento VARCHAR(255) NULL)"
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
        End If

        If VersaoWeb Then
            ficheiroCVS = CaminhoSite & "MISI_Util\Agrupamentos20112012.csv"
        Else
            ficheiroCVS = My.Application.Info.DirectoryPath & "\MISI_Util\MISI_Agrupamentos"
        End If

        'verifica se o ficheiro existe
        If FileIO.FileSystem.FileExists(ficheiroCVS) = False Then
            ' As for schools, returning here after the staging table was created leaves that table
            ' in place but skips the merge.
            Exit Sub
        End If

        If VersaoWeb <> True Then 'DESATIVADO A PEDIDO.

            'Variáveis para ligação ao ficheiro EXCEL
            Dim conStr As String
            Dim sqlStr As String
            Dim cmd As OleDb.OleDbCommand
            Dim conter As OleDb.OleDbConnection
            Dim Readerter As OleDb.OleDbDataReader

            conStr = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & ficheiroCVS & ";Extended Properties=Excel 8.0;"
            conter = New OleDb.OleDbConnection(conStr)

            sqlStr = "Select * From [MISI_Agrupamentos$]"
            cmd = New OleDb.OleDbCommand(sqlStr, conter)
            Try
                conter.Open()
                Readerter = cmd.ExecuteReader()
                While Readerter.Read()
                    VCod_Agrupamento = ""
                    VNome_Agrupamento = ""

                    ' VCod_Agrupamento
                    If Readerter.GetValue(0) IsNot DBNull.Value Then
                        ' Only the first two sheet columns are read, by position 0 and 1; any
                        ' further columns are ignored.
                        VCod_Agrupamento = Readerter.GetValue(0)
                    End If

                    'VNome_Agrupamento
                    If Readerter.GetValue(1) IsNot DBNull.Value Then
                        VNome_Agrupamento = Readerter.GetValue(1)
                    End If

                    'Se o codigo do agrupamento é válido, insere a linha.
                    If VCod_Agrupamento <> "" Then
                        ' A row with a code but an empty name cell is still staged.
                        StringAgrupamentos = "INSERT INTO D_AgrupamentosMISI_TMP (Cod_Agrupamento, Nome_Agrupamento) VALUES (" & VCod_Agrupamento & ", '" & UtilDAL.FazTextoSQL(VNome_Agrupamento) & "')"
                        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)
                    End If
                End While
                Readerter.Close()

            Catch ex As Exception
                If VersaoWeb Then
                    BriteRix.DAL.ActualizacaoService.EscreveLogErro("Actualiza Agrupamentos MISI - Excel", ex.ToString)
                Else
                    MsgBox(ex.ToString)
                End If
                ' As in the schools import, an error while reading the sheet returns before the
                ' merge, so no grouping is deleted.
                Exit Sub
            Finally
                conter.Dispose()
            End Try 'DESATIVADO A PEDIDO. Para reactivar, remover a linha do IF antes do TRY, e a linha do END IF a seguir ao FINALLY

        Else
            'Porque o modo EXCEL anterior não funciona em Produção (Servidor Web) vamos usar estritamente o CSV

            Conteudo = FileIO.FileSystem.ReadAllText(ficheiroCVS, UTF7)
            ' Splits on CR the same way as ActualizaEscolasMISI. Each non-blank line needs at
            ' least two ';'-separated fields, and a shorter line throws out of the method because
            ' this loop has no Try.
            LinhasDadosArray = Conteudo.Split(vbCr)  'Funciona também para vbCrlf
            For Each row As String In LinhasDadosArray
                If Trim(row) = "" Or row.Length = 1 Then Continue For

                DadosLinhasArray = Split(row, ";")
                'Reset das variáveis
                VCod_Agrupamento = ""
                VNome_Agrupamento = ""

                If Trim(DadosLinhasArray(0)) <> "" Then VCod_Agrupamento = DadosLinhasArray(0)
                If Trim(DadosLinhasArray(1)) <> "" Then VNome_Agrupamento = Replace(Replace(DadosLinhasArray(1), vbLf, ""), vbCr, "") 'Por causa das notas na celulas que são importadas com Cr ou Lf

                If VCod_Agrupamento <> "" Then
                    StringAgrupamentos = "INSERT INTO D_AgrupamentosMISI_TMP (Cod_Agrupamento, Nome_Agrupamento) VALUES (" & VCod_Agrupamento & ", '" & UtilDAL.FazTextoSQL(VNome_Agrupamento) & "')"
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)
                End If

            Next
        End If

        Try
            'UPDATE:
            StringAgrupamentos = "UPDATE D_AgrupamentosMISI SET D_AgrupamentosMISI.Nome_Agrupamento = D_AgrupamentosMISI_TMP.Nome_Agrupamento FROM D_AgrupamentosMISI INNER JOIN D_AgrupamentosMISI_TMP ON D_AgrupamentosMISI.Cod_Agrupamento = D_AgrupamentosMISI_TMP.Cod_Agrupamento "
            ' Only the name is refreshed; a code present in both tables keeps its stored row.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)

            'INSERT: Apenas os agrupamentos que não existem na tabela
            StringAgrupamentos = "INSERT INTO D_AgrupamentosMISI (Cod_Agrupamento, Nome_Agrupamento) SELECT Cod_Agrupamento, Nome_Agrupamento FROM D_AgrupamentosMISI_TMP WHERE (Cod_Agrupamento NOT IN (SELECT Cod_Agrupamento FROM D_AgrupamentosMISI))"
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)

            'DELETE: Apagar os agrupamentos que não são da listagem oficial
            StringAgrupamentos = "DELETE FROM D_AgrupamentosMISI WHERE (Cod_Agrupamento NOT IN (SELECT Cod_Agrupamento FROM D_AgrupamentosMISI_TMP))"
            ' As with schools, an empty staging table makes this DELETE remove every grouping.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)

            'DROP: Apagar a tabela temporária
            StringAgrupamentos = "DROP TABLE D_AgrupamentosMISI_TMP"
            ' DROP runs last, so an exception in an earlier statement skips it and leaves the
            ' staging table for the next run.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, StringAgrupamentos)

        Catch ex As Exception
            If VersaoWeb Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Actualiza Agrupamentos MISI - SQL", ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    'Duplica as plicas para que o texto possa ser usado num literal SQL
    Private Shared Function TextoSQL(ByVal Texto As String) As String
        ' Only single quotes are changed: it's becomes it''s. Callers wrap the result in single
        ' quotes, and values pasted without quotes, such as the numeric codes, do not pass through
        ' here.
        Return Replace(Texto, "'", "''")
    End Function
End Class
