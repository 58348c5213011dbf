' Shared maintenance routines that backfill or seed rows in the school database, mostly by
' building SQL text and sending it through Actualizacoes_Funcoes.GetDataSet and ExecuteSQL, with
' some queries built through the SubSonic DAL. Routines taking NomeProvider use that provider's
' connection string, while the module and enrolment-status routines always use "SubSonicProvider".
' InsereModuloComMatriz finds or creates a curricular module and hands it to
' InsereModuloNasOfertas. That routine links the module to a matrix, adds a distribution row per
' curricular offer, then adds a module line per enrolment line. The Insere* seed routines fill
' lookup tables in one batch each, and only InsereSituacaoMatricula checks for existing rows
' first.
Imports MilaLiaService
Imports SubSonic
Imports System.Web.Configuration
Imports System.Security.Cryptography

Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>
    ''' Walks every behaviour record, finds the discipline and class reached from its enrolment and
    ''' professor, and writes them back onto the record. The join goes enrolment, enrolment line,
    ''' shift offer, professor shift, curricular offer, distribution, matrix, discipline. A record
    ''' with no match keeps its old values. With several matches each UPDATE overwrites the last, so
    ''' the final row returned wins.
    ''' </summary>
    Public Shared Sub ColocaDisciplinaTurmaComportamentoAluno(ByVal NomeProvider As String)
        Dim Condicao As String
        ' The whole behaviour table is read into memory before any update runs. Each row then
        ' issues its own query and updates.
        Dim objmat As System.Data.DataSet = DAL.DB.Select().From(DAL.MatriculaComportamentoAluno.Schema).ExecuteDataSet

        ' The class key comes from the curricular offer, not from the discipline, because Fk_Turma
        ' lives on M_OfertaCurricular.
        Dim objProfColumns() As String = {DAL.Disciplina.Columns.Pk_Disciplina, DAL.OfertaCurricular.Columns.Fk_Turma}

        For Each objRowmat As System.Data.DataRow In objmat.Tables(0).Rows
            Dim objProfessor As System.Data.DataSet = DAL.DB.Select(objProfColumns).From(DAL.Matricula.Schema).InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn) _
                                                                        .InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                                        .InnerJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                                        .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                                                        .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                        .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                                        .InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                                                                        .Where(DAL.Matricula.Pk_MatriculaColumn).IsEqualTo(CInt(objRowmat.Item("FK_Matricula"))) _
                                                                        .And(DAL.ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(CInt(objRowmat.Item("FK_Professor"))).ExecuteDataSet
            ' A DBNull in FK_Matricula or FK_Professor makes CInt above throw
            ' InvalidCastException. That stops the loop with the earlier records already updated.
            For Each objRow As System.Data.DataRow In objProfessor.Tables(0).Rows
                Condicao = "UPDATE M_MatriculaComportamentoAluno SET FK_Disciplina = " & CInt(objRow.Item("PK_Disciplina")) & ", FK_Turma = " & CInt(objRow.Item("FK_Turma")) & " WHERE (PK_MatriculaComportamentoAluno = " & CInt(objRowmat.Item("PK_MatriculaComportamentoAluno")) & ")"
                ' Each record's update is sent in its own ExecuteSQL call rather than collected
                ' into one batch.
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Condicao)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sets each course contract's start year to the earliest school year of any class using that
    ''' course's matrix at the same school, and its end year two years later. Contracts whose course
    ''' and school have no matching class get no row from the query and are left untouched.
    ''' </summary>
    Public Shared Sub ColocaAnoLectivoInicioFimContratoCurso(ByVal NomeProvider As String)
        Dim objds As System.Data.DataSet
        Dim StrSQL As String = "SELECT C_CursoContratoFormacao.FK_Curso, C_CursoContratoFormacao.FK_Escola, MIN(M_Turma.AnoLectivo) AS AnoLect "
        ' The minimum is taken per course and per school.
        StrSQL = StrSQL & "FROM M_Turma INNER JOIN M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN C_CursoContratoFormacao ON C_MatrizCurricular.FK_Curso = C_CursoContratoFormacao.FK_Curso AND M_OfertaCurricular.FK_Escola = C_CursoContratoFormacao.FK_Escola "
        ' Grouping on both keys keeps the same course at two schools as two separate rows.
        StrSQL = StrSQL & "GROUP BY C_CursoContratoFormacao.FK_Curso, C_CursoContratoFormacao.FK_Escola "

        objds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
        For Each objRow As System.Data.DataRow In objds.Tables(0).Rows
            ' The WHERE filters on FK_Curso and FK_Escola, so each contract row gets the years of
            ' its own school. For example, an earliest AnoLectivo of 2010 sets start 2010 and end
            ' 2012.
            StrSQL = "UPDATE C_CursoContratoFormacao SET AnoLectivoInicio = " & CInt(objRow.Item("AnoLect")) & ", AnoLectivoFim = " & CInt(objRow.Item("AnoLect")) + 2 & " WHERE (FK_Curso = " & CInt(objRow.Item("FK_Curso")) & ") AND (FK_Escola = " & CInt(objRow.Item("FK_Escola")) & ") "

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
        Next
    End Sub
    ''' <summary>
    ''' Ensures a module exists and is linked to matrix IDMatriz. IDModulo 0 means "find by
    ''' designation and code, or create it". A nonzero IDModulo is linked only when
    ''' C_ModuloDisciplina has no row for that pair, so repeated calls add no duplicate links.
    ''' </summary>
    Public Shared Sub InsereModuloComMatriz(ByVal IDMatriz As Integer, ByVal Numero As Integer, ByVal Codigo As String, ByVal Designacao As String, ByVal CargaHoraria As Double, ByVal NaoEditavel As Integer, ByVal IDModulo As Integer)
        Dim objds As System.Data.DataSet
        Dim StrSQL1 As String = ""
        Dim StrSQL2 As String = ""
        Dim StrSQL3 As String = ""
        Dim StrSQL4 As String = ""
        ' A zero matrix means nothing to link to, so the routine returns without touching the
        ' database.
        If IDMatriz = 0 Then
            Exit Sub
        End If

        ' The LIKE comparisons treat % and _ in Designacao or Codigo as wildcards, so such input
        ' can match more than one module. Rows(0) then picks whichever the server returns first.
        If IDModulo = 0 Then
            'Procuramos módulo que já esteja na tabela
            StrSQL2 = "SELECT  PK_ModuloCurricular FROM C_ModuloCurricular WHERE (Designacao LIKE '" & Replace(Designacao, "'", "''") & "') AND (Codigo LIKE '" & Replace(Codigo, "'", "''") & "') GROUP BY PK_ModuloCurricular "
            Try
                objds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL2)
                If objds.Tables(0).Rows.Count = 0 Then
                    Dim IDModulo1 As Integer = 0
                    StrSQL1 = "INSERT INTO C_ModuloCurricular ( Numero, Codigo, Designacao, CargaHoraria, NaoEditavel, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                    ' The new module gets FK_Escola NULL and today's date for both timestamps.
                    ' CONVERT style 105 parses the dd-MM-yyyy text, so the time part is midnight.
                    ' CargaHoraria is formatted with the invariant culture, so 12.5 is sent as
                    ' "12.5" and not as "12,5" under a Portuguese culture.
                    StrSQL1 = StrSQL1 & "VALUES (" & Numero & ", '" & Replace(Codigo, "'", "''") & "', '" & Replace(Designacao, "'", "''") & "', " & CargaHoraria.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & NaoEditavel & ", NULL, CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL1)

                    ' The generated key is recovered by rerunning the same lookup query after the
                    ' insert.
                    IDModulo1 = CInt(Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL2).Tables(0).Rows(0).Item(0))

                    ' False makes the new distribution rows carry Ordem 0 and CargaHoraria 0
                    ' instead of Numero and CargaHoraria.
                    InsereModuloNasOfertas(IDModulo1, IDMatriz, Numero, CargaHoraria, False)
                Else
                    ' An existing module is handled by calling this routine again with its key.
                    ' With a nonzero key the nested call takes the Else branch and links the
                    ' module only if it is not linked yet.
                    InsereModuloComMatriz(IDMatriz, Numero, Codigo, Designacao, CargaHoraria, NaoEditavel, CInt(objds.Tables(0).Rows(0).Item(0)))
                End If
            Catch ex As Exception
                ' Throw without an argument rethrows the same exception with its original stack
                ' trace.
                Throw
            End Try
        Else
            StrSQL1 = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina  WHERE (FK_MatrizCurricular = " & IDMatriz & ") AND (FK_ModuloCurricular = " & IDModulo & ") GROUP BY PK_ModuloDisciplina "
            objds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL1)
            If objds.Tables(0).Rows.Count = 0 Then
                InsereModuloNasOfertas(IDModulo, IDMatriz, Numero, CargaHoraria, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first module key whose CodigoInterno matches, or 0 when none does. Zero is the
    ''' same value InsereModuloComMatriz takes as "look the module up by code".
    ''' </summary>
    Public Shared Function DaIDModuloPeloCodigoInterno(ByVal CodigoInterno As Integer) As Integer
        Dim StrSQL As String = ""
        Dim objds As System.Data.DataSet
        ' This empty DataSet is replaced by the query result two lines later.
        objds = New System.Data.DataSet
        StrSQL = "SELECT PK_ModuloCurricular AS ID FROM C_ModuloCurricular WHERE (CodigoInterno = " & CodigoInterno & ") GROUP BY PK_ModuloCurricular"
        objds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL)
        If objds.Tables(0).Rows.Count <> 0 Then
            Return CInt(objds.Tables(0).Rows(0).Item(0))
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Links module IDModulo to matrix IDMatriz in three steps. It adds the C_ModuloDisciplina row,
    ''' then one M_DistribuicaoModulo per curricular offer of the matrix, then one
    ''' M_LinhaMatriculaModulo per enrolment line on those offers. Nothing here checks for existing
    ''' rows, so callers must avoid calling it twice for the same pair.
    ''' </summary>
    Public Shared Sub InsereModuloNasOfertas(ByVal IDModulo As Integer, ByVal IDMatriz As Integer, ByVal Numero As Integer, ByVal CargaHoraria As Double, ByVal ColocaCargaHorariaDistribuicaoModulo As Boolean)
        Dim objds As System.Data.DataSet
        Dim StrSQL1 As String = ""
        Dim StrSQL2 As String = ""
        Dim Cont As Boolean = False
        StrSQL1 = "INSERT INTO C_ModuloDisciplina (FK_ModuloCurricular, FK_MatrizCurricular, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
        StrSQL1 = StrSQL1 & "VALUES (" & IDModulo & ", " & IDMatriz & ", CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL1)
        StrSQL2 = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
        StrSQL2 = StrSQL2 & "FROM M_OfertaCurricular INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "
        StrSQL2 = StrSQL2 & "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ")"
        ' Each curricular offer whose distribution belongs to the matrix gets its own distribution
        ' row for the module.
        For Each objRow As System.Data.DataRow In Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL2).Tables(0).Rows

            Cont = True
            StrSQL1 = "INSERT INTO M_DistribuicaoModulo (FK_OfertaCurricular, FK_ModuloCurricular, Ordem, Precedencia, Numero, CargaHoraria, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            ' With the flag set, Numero 3 and CargaHoraria 25.5 give Ordem 3, Numero 3 and
            ' CargaHoraria 25.5. With it cleared they give Ordem 0, Numero 3 and CargaHoraria 0.
            ' Precedencia is always NULL.
            If ColocaCargaHorariaDistribuicaoModulo = True Then
                StrSQL1 = StrSQL1 & "VALUES (" & CInt(objRow.Item("PK_OfertaCurricular")) & ", " & IDModulo & ", " & Numero & ", NULL, " & Numero & ", " & CargaHoraria.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "
            Else
                StrSQL1 = StrSQL1 & "VALUES (" & CInt(objRow.Item("PK_OfertaCurricular")) & ", " & IDModulo & ", 0, NULL, " & Numero & ", 0, CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & Date.Now.ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "
            End If

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL1)
        Next

        ' One row per enrolment line per offer. An offer whose shifts hold 30 enrolment lines
        ' yields 30 rows here, all with the same PK_OfertaCurricular.
        StrSQL2 = "SELECT  M_OfertaCurricular.PK_OfertaCurricular, M_LinhaMatricula.PK_LinhaMatricula "
        StrSQL2 = StrSQL2 & "FROM M_OfertaCurricular INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno "
        StrSQL2 = StrSQL2 & "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ")"

        objds = New System.Data.DataSet
        objds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL2)
        Dim objds2 As System.Data.DataSet
        For Each objRowOfertas As System.Data.DataRow In objds.Tables(0).Rows
            ' This finds every distribution row for this offer and module, the one just inserted
            ' and any that already existed. Each of them gets a module line for the student.
            objds2 = DAL.DB.Select(DAL.DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(DAL.DistribuicaoModulo.Schema) _
                     .Where(DAL.DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(objRowOfertas.Item("PK_OfertaCurricular")) _
                     .And(DAL.DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

            For Each objRowDist As System.Data.DataRow In objds2.Tables(0).Rows
                ' Every student module line starts with Nota 0. The timestamps use GETDATE, so
                ' they carry the server's current date and time, unlike the date-only values
                ' written above.
                StrSQL1 = "INSERT INTO M_LinhaMatriculaModulo (Fk_LinhaMatricula, Fk_DistribuicaoModulo, Nota, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & CInt(objRowOfertas("PK_LinhaMatricula")) & ", " & CInt(objRowDist(DAL.DistribuicaoModulo.Columns.Pk_DistribuicaoModulo)) & ", 0, GETDATE(), 'GALMELIO +AZ - ATUALIZAÇÃO', GETDATE(), 'GALMELIO +AZ - ATUALIZAÇÃO')"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, StrSQL1)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Seeds the seven regional directorates as one semicolon-separated batch in a single
    ''' ExecuteSQL call. The table is not checked first, so a second run inserts seven duplicates.
    ''' </summary>
    Public Shared Sub InsereDREs(ByVal NomeProvider As String)
        Dim StrSQL As String = "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('do Norte'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('do Centro'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('de Lisboa'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('do Alentejo'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('do Algarve'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('dos Açores'); "
        StrSQL = StrSQL & "INSERT INTO D_DRE (Descricao) "
        StrSQL = StrSQL & "VALUES ('da Madeira') "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
    End Sub
    ''' <summary>
    ''' Seeds the CAE rows with FK_DRE numbers that follow the order InsereDREs inserts regions,
    ''' from 1 = 'do Norte' to 7 = 'da Madeira'. InsereDREs must therefore have run first, and the
    ''' D_DRE keys must match that insertion order. 'Lisboa', for example, is tied to 3, 'de
    ''' Lisboa'.
    ''' </summary>
    Public Shared Sub InsereCAEs(ByVal NomeProvider As String)
        Dim StrSQL As String = "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Aveiro', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Baixo Alentejo e Alentejo Litoral', 4); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Braga', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Bragança', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Castelo Branco', 2); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Coimbra', 2); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Alentejo Central', 4); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Algarve', 5); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Guarda', 2); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Leiria', 2); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Lisboa', 3); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Alto Alentejo', 4); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Porto', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Lezíria e Médio Tejo', 3); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Península de Setúbal', 3); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Viana do Castelo', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Vila Real', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Viseu', 2); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Oeste', 3); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Douro Sul', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Entre Douro e Vouga', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('Tâmega', 1); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        ' The Azores and Madeira have no CAE of their own. These placeholder rows still give their
        ' directorates, 6 and 7, one CAE each.
        StrSQL = StrSQL & "VALUES ('(Nenhum - Açores)', 6); "
        StrSQL = StrSQL & "INSERT INTO D_CAE (Descricao, FK_DRE) "
        StrSQL = StrSQL & "VALUES ('(Nenhum - Madeira)', 7) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
    End Sub
    ''' <summary>
    ''' Seeds three administrative-service roles in one batch, with no check for existing rows.
    ''' </summary>
    Public Shared Sub InsereSAEs(ByVal NomeProvider As String)
        Dim StrSQL As String = "INSERT INTO D_SAE (Descricao) "
        StrSQL = StrSQL & "VALUES ('Chefe dos Serviços Administrativos'); "
        StrSQL = StrSQL & "INSERT INTO D_SAE (Descricao) "
        StrSQL = StrSQL & "VALUES ('Chefe de Repartição'); "
        StrSQL = StrSQL & "INSERT INTO D_SAE (Descricao) "
        StrSQL = StrSQL & "VALUES ('Director') "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
    End Sub
    ''' <summary>
    ''' Seeds eleven management-body descriptions, each with the CodigoDAPP given here. The two
    ''' presidents of the directive and executive councils share code 1.
    ''' </summary>
    Public Shared Sub InsereOrgaos(ByVal NomeProvider As String)
        Dim StrSQL As String = "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente do Conselho Directivo', 1); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Director', 9); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente da Comissão Instaladora', 4); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Director Executivo', 2); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Director Pedagógico', 8); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Entidade Proprietária', 6); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente do Conselho Executivo', 1); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente da Comissão Executiva Instaladora', 3); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente da Comissão Provisória', 5); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Director Técnico-Pedagógico', 7); "
        StrSQL = StrSQL & "INSERT INTO D_OrgaoGestao (Descricao, CodigoDAPP) "
        StrSQL = StrSQL & "VALUES ('Presidente da Direcção Executiva', 0) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
    End Sub
    ''' <summary>
    ''' Adds an enrolment status, linked to teaching level 2, only when no row has the same
    ''' abbreviation. The match here uses = and is exact, unlike the LIKE lookup in
    ''' InsereModuloComMatriz.
    ''' </summary>
    Public Shared Sub InsereSituacaoMatricula(ByVal Abreviatura As String, ByVal Descricao As String)
        Dim Strsql1 As String = ""
        Dim Strsql2 As String = ""
        Dim IDMat As Integer
        Strsql2 = "SELECT PK_SituacaoMatricula FROM D_SituacaoMatricula WHERE (Abreviatura = '" & Replace(Abreviatura, "'", "''") & "') GROUP BY PK_SituacaoMatricula "
        ' Any exception is caught and discarded, so the caller gets no sign of failure. If the
        ' link insert fails, the status row inserted just before it remains without its level
        ' link.
        Try
            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Strsql2).Tables(0).Rows.Count = 0 Then
                Strsql1 = "INSERT INTO D_SituacaoMatricula (Abreviatura, Descricao) "
                Strsql1 = Strsql1 & "VALUES ('" & Replace(Abreviatura, "'", "''") & "', '" & Replace(Descricao, "'", "''") & "') "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Strsql1)
                ' The new status key is recovered by rerunning the abbreviation lookup after the
                ' insert.
                IDMat = CInt(Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Strsql2).Tables(0).Rows(0).Item(0))

                Strsql1 = "INSERT INTO D_SituacaoMatriculaNivelEnsino (FK_SituacaoMatricula, FK_NivelEnsino) "
                Strsql1 = Strsql1 & "VALUES (" & IDMat & ", 2) "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Strsql1)
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
