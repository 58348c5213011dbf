' Builds the lists behind an export: a check for professional-course classes whose subjects have
' no teacher, the guardians and students to send for each school level, and a match of
' home-schooling records to their students and guardians. The guardian and student methods share
' one pattern. They read the school's EscolasAgrupamento rows into a literal IN list, find the
' distinct IDs in the enrolment database for the year and the cut-off date, split those IDs into
' batches of 999, and load the full records batch by batch from the identity database. Each method
' is self-contained, shares no state with the others and needs no particular call order.
Imports System.ServiceModel
Imports InovarDal
Imports BriteRix
Imports DALIDENT = InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

#Region "Validações Exportação"

    ''' <summary>
    ''' Returns one DTO for each distinct class, year and subject in the professional database for
    ''' AnoLectivo whose offering has hours above zero, belongs to a class flagged for export, is
    ''' not subject 323, and has no teacher found in the identity database.
    ''' </summary>
    Public Function DaListaDisciplinasSemDocenteProfissional_MISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of BriteRix.DALDTOs.DTOProfessores)
        Dim Lista As New List(Of BriteRix.DALDTOs.DTOProfessores)

        Dim subQuery As String
        ' Correlated subquery against the identity database: a missing shift-teacher row (NULL
        ' from the left join) becomes 0 through isnull, so no teacher matches and the subquery
        ' yields NULL. The outer "IS NULL" test therefore keeps offerings with no assigned teacher
        ' and also those whose teacher key has no row in the identity table.
        subQuery = "select " & DALIDENT.Professor.Columns.Pk_Professor &
                    " from " & SQL.GetBdName(BdItem.IDENT) & "." & DALIDENT.Professor.Schema.QualifiedName &
                    " where " & DALIDENT.Professor.Columns.Pk_Professor & " = isnull(" & DAL.ProfessorTurno.Columns.Fk_Professor & ", 0)"

        ' The left outer join keeps offerings that have no ProfessorTurno row, which are exactly
        ' the ones the subquery test selects. GROUP BY folds the several shift rows of one
        ' offering into a single class, year and subject row, and rows are ordered by year key,
        ' then class name.
        Using TurmasOfOfertas As DataTable = SQL.Q(BdItem.PROFISSIONAL,
                                    DAL.DB.Select(DAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                  DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_Ano",
                                                  DAL.Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina") _
                               .From(DAL.Turma.Schema) _
                               .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
                               .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                               .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                               .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                               .InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                               .LeftOuterJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                               .BuildSqlStatement() &
                               " WHERE " & DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo" &
                               " AND (" & subQuery & ") IS NULL" &
                               " AND " & DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName & " > 0" &
                               " AND " & DAL.Disciplina.Columns.Pk_Disciplina & " <> 323" &
                               " AND " & DAL.Turma.Columns.ExportarTurmaParaMISI & " <> 0" &
                               " GROUP BY " & String.Join(", ", {DAL.Turma.DesignacaoColumn.QualifiedName,
                                                         DAL.Turma.Fk_AnoColumn.QualifiedName,
                                                         DAL.Disciplina.NomeExtensoColumn.QualifiedName}) &
                               " ORDER BY " & DAL.Turma.Fk_AnoColumn.QualifiedName & ", " & DAL.Turma.DesignacaoColumn.QualifiedName,
                               SQL.Parameter("AnoLectivo", AnoLectivo))

            For Each row As DataRow In TurmasOfOfertas.Rows
                Dim strAno = ""
                ' Year keys 14, 15 and 16 become the labels "1(10)", "2(11)" and "3(12)". Any
                ' other key, or a missing one read as 0, leaves strAno empty, so the name starts
                ' with a space. For example, FK_Ano 15 and Turma "B" give "2(11) B".
                Select Case DataRows.Try(row, "FK_Ano", 0)
                    Case 14 : strAno = "1(10)"
                    Case 15 : strAno = "2(11)"
                    Case 16 : strAno = "3(12)"
                End Select
                Dim NomeTurma = "{0} {1}".FormatWith(strAno, DataRows.Try(row, "Turma"))
                Dim NomeDisciplina = DataRows.Try(row, "Disciplina")
                ' Only the subject, the fixed level text, the class name and IDEscola carry data;
                ' every other constructor argument is a constant empty, zero or False value.
                Lista.Add(New BriteRix.DALDTOs.DTOProfessores(NomeDisciplina, "ENSINO PROFISSIONAL", NomeTurma, "", IDEscola, 0, "", "", False, 0, False, 0, ""))
            Next
        End Using

        Return Lista
    End Function

#End Region

#Region "Encarregados de Educação"

    ''' <summary>
    ''' Guardians of students enrolled in year keys 1 to 4 in any school of IDEscola's group for
    ''' AnoLectivo, with an enrolment date on or before DataMaxima. Each guardian appears once.
    ''' </summary>
    Public Function GetListaEEExportacaoMISI_PreEscolar(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, DataMaxima As String) As DALIDENT.EncarregadoEducacaoCollection
        Dim utilServices As New UtilService
        ' Seeding the list with "(-1" keeps the IN clause valid SQL even when the school has no
        ' group rows. For example, group keys 7 and 9 give "(-1, 7, 9)".
        Dim EscolasAgrupamento As String = "(-1"
        Dim listaIDEE As New Dictionary(Of Integer, List(Of Integer))
        Dim inLoop As Integer = 1
        Dim index As Integer = 1
        Dim lstInner As New List(Of Integer)
        Dim listaEE As New DALIDENT.EncarregadoEducacaoCollection
        Dim SqlStringEE As String = ""
        Dim oDataSet As DataSet = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
        For Each row As DataRow In oDataSet.Tables(0).Rows
            EscolasAgrupamento = EscolasAgrupamento + ", " + DataRows.Try(row, "PK_EscolaAgrupamento")
        Next
        EscolasAgrupamento = EscolasAgrupamento + ")"

        ' Enrolments are joined to their classes so the WHERE clause below can filter on the class
        ' year, school and year key.
        SqlStringEE = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEE").
                                         From(DALENSINOBASICO.Turma.Schema).
                                         InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                         BuildSqlStatement

        ' AnoLectivo goes in as a parameter, but the school list and the date comparison are
        ' written straight into the SQL text. CDateMinha parses DataMaxima, and only its date part
        ' is compared.
        SqlStringEE = SqlStringEE + "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (1, 2, 3, 4)) " &
                      " AND (" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasAgrupamento & ") " &
                      " AND (" & utilServices.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "

        ' Grouping by guardian key collapses siblings, so each guardian ID is returned once.
        SqlStringEE = SqlStringEE + "GROUP BY " + DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao + " "

        Dim listaEEs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                          SqlStringEE, SQL.Parameter("AnoLectivo", AnoLectivo))

        ' inLoop counts one ahead of lstInner, so the flush at 1000 moves 999 IDs: the 1000th row
        ' triggers it, and that row then starts the next batch. The flushed batch is copied
        ' because lstInner is cleared and reused. A NULL guardian key is read as 0 and kept.
        For Each row As DataRow In listaEEs.Rows
            If inLoop = 1000 Then
                listaIDEE.Add(index, New List(Of Integer)(lstInner))
                inLoop = 1
                index = index + 1
                lstInner.Clear()
            End If
            inLoop = inLoop + 1
            lstInner.Add(DataRows.Try(row, "IDEE", 0))
        Next
        ' The last partial batch is always added, so an empty query result still gives key 1 with
        ' an empty list, which is then queried.
        listaIDEE.Add(index, lstInner)

        ' One IN query per batch loads full guardian records from the identity database. While
        ' listaEE is still empty, the batch goes through CopyTo; once it holds records, AddRange
        ' appends. If the first batch loads nothing, the next batch also takes the CopyTo path.
        For Each inde As Integer In listaIDEE.Keys
            Dim lstEE As New DALIDENT.EncarregadoEducacaoCollection
            lstEE = DALIDENT.DB.Select.From(DALIDENT.EncarregadoEducacao.Schema) _
                                .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(listaIDEE(inde)) _
                                .ExecuteAsCollection(Of DALIDENT.EncarregadoEducacaoCollection)

            If listaEE.Count = 0 Then
                lstEE.CopyTo(listaEE)
            Else
                listaEE.AddRange(lstEE)
            End If
        Next

        Return listaEE
    End Function

    ''' <summary>
    ''' Same flow as the pre-school method, with a different year filter: only year keys 14, 15 and
    ''' 16 are excluded, so guardians of students in year keys 1 to 4 are returned here as well.
    ''' </summary>
    Public Function GetListaEEExportacaoMISI_Regular(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, DataMaxima As String) As DALIDENT.EncarregadoEducacaoCollection
        Dim utilServices As New UtilService
        Dim EscolasAgrupamento As String = "(-1"
        Dim listaIDEE As New Dictionary(Of Integer, List(Of Integer))
        Dim inLoop As Integer = 1
        Dim index As Integer = 1
        Dim lstInner As New List(Of Integer)
        Dim listaEE As New DALIDENT.EncarregadoEducacaoCollection
        Dim SqlStringEE As String = ""
        Dim oDataSet As DataSet = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
        For Each row As DataRow In oDataSet.Tables(0).Rows
            EscolasAgrupamento = EscolasAgrupamento + ", " + DataRows.Try(row, "PK_EscolaAgrupamento")
        Next
        EscolasAgrupamento = EscolasAgrupamento + ")"

        SqlStringEE = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEE").
                                         From(DALENSINOBASICO.Turma.Schema).
                                         InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                         BuildSqlStatement

        ' NOT IN (14, 15, 16) is the only condition that differs from the pre-school query.
        SqlStringEE = SqlStringEE + "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & DALENSINOBASICO.Turma.Columns.Fk_Ano & " NOT IN (14, 15, 16)) " &
                      " AND (" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasAgrupamento & ") " &
                      " AND (" & utilServices.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "

        SqlStringEE = SqlStringEE + "GROUP BY " + DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao + " "

        Dim listaEEs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                          SqlStringEE, SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Same 999-ID batching as in the pre-school guardian method, including the kept 0 for a
        ' NULL guardian key.
        For Each row As DataRow In listaEEs.Rows
            If inLoop = 1000 Then
                listaIDEE.Add(index, New List(Of Integer)(lstInner))
                inLoop = 1
                index = index + 1
                lstInner.Clear()
            End If
            inLoop = inLoop + 1
            lstInner.Add(DataRows.Try(row, "IDEE", 0))
        Next
        listaIDEE.Add(index, lstInner)

        ' Each batch is loaded separately, and its results are appended in batch order.
        For Each inde As Integer In listaIDEE.Keys
            Dim lstEE As New DALIDENT.EncarregadoEducacaoCollection
            lstEE = DALIDENT.DB.Select.From(DALIDENT.EncarregadoEducacao.Schema) _
                                .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(listaIDEE(inde)) _
                                .ExecuteAsCollection(Of DALIDENT.EncarregadoEducacaoCollection)

            If listaEE.Count = 0 Then
                lstEE.CopyTo(listaEE)
            Else
                listaEE.AddRange(lstEE)
            End If
        Next

        Return listaEE
    End Function

    ''' <summary>
    ''' Same flow as the other guardian methods, restricted to year keys 14, 15 and 16, the keys the
    ''' validation method labels "1(10)" to "3(12)".
    ''' </summary>
    Public Function GetListaEEExportacaoMISI_Secundario(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, DataMaxima As String) As DALIDENT.EncarregadoEducacaoCollection
        Dim utilServices As New UtilService
        Dim EscolasAgrupamento As String = "(-1"
        Dim listaIDEE As New Dictionary(Of Integer, List(Of Integer))
        Dim inLoop As Integer = 1
        Dim index As Integer = 1
        Dim lstInner As New List(Of Integer)
        Dim listaEE As New DALIDENT.EncarregadoEducacaoCollection
        Dim SqlStringEE As String = ""
        Dim oDataSet As DataSet = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
        For Each row As DataRow In oDataSet.Tables(0).Rows
            EscolasAgrupamento = EscolasAgrupamento + ", " + DataRows.Try(row, "PK_EscolaAgrupamento")
        Next
        EscolasAgrupamento = EscolasAgrupamento + ")"

        SqlStringEE = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEE").
                                         From(DALENSINOBASICO.Turma.Schema).
                                         InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                         BuildSqlStatement

        ' IN (14, 15, 16) is the only condition that differs from the regular and pre-school
        ' queries.
        SqlStringEE = SqlStringEE + "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (14, 15, 16)) " &
                      " AND (" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasAgrupamento & ") " &
                      " AND (" & utilServices.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "

        SqlStringEE = SqlStringEE + "GROUP BY " + DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao + " "

        Dim listaEEs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                          SqlStringEE, SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Batches of 999 IDs, exactly as in the other guardian methods.
        For Each row As DataRow In listaEEs.Rows
            If inLoop = 1000 Then
                listaIDEE.Add(index, New List(Of Integer)(lstInner))
                inLoop = 1
                index = index + 1
                lstInner.Clear()
            End If
            inLoop = inLoop + 1
            lstInner.Add(DataRows.Try(row, "IDEE", 0))
        Next
        listaIDEE.Add(index, lstInner)

        ' Each batch runs one query against the identity database, and the results are merged into
        ' listaEE.
        For Each inde As Integer In listaIDEE.Keys
            Dim lstEE As New DALIDENT.EncarregadoEducacaoCollection
            lstEE = DALIDENT.DB.Select.From(DALIDENT.EncarregadoEducacao.Schema) _
                                .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(listaIDEE(inde)) _
                                .ExecuteAsCollection(Of DALIDENT.EncarregadoEducacaoCollection)

            If listaEE.Count = 0 Then
                lstEE.CopyTo(listaEE)
            Else
                listaEE.AddRange(lstEE)
            End If
        Next

        Return listaEE
    End Function

    ''' <summary>
    ''' Always returns a new, empty collection whatever ListaIDTurmas holds, so callers receive zero
    ''' guardians.
    ''' </summary>
    Public Function GetListaEEExportacaoMISI_EFA(ByVal ListaIDTurmas As Dictionary(Of Integer, Integer)) As DALIDENT.EncarregadoEducacaoCollection
        Dim utilServices As New UtilService
        Dim listaIDEE As New Dictionary(Of Integer, List(Of Integer))
        Dim inLoop As Integer = 1
        Dim index As Integer = 1
        Dim lstInner As New List(Of Integer)
        Dim listaEE As New DALIDENT.EncarregadoEducacaoCollection

        Return listaEE
    End Function

#End Region

#Region "Alunos"

    ''' <summary>
    ''' Student counterpart of the pre-school guardian method: distinct student IDs enrolled in year
    ''' keys 1 to 4 in the school's group for AnoLectivo by DataMaxima, loaded as identity student
    ''' records.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_PreEscolar(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, DataMaxima As String) As DALIDENT.IdentAlunoCollection
        Dim utilServices As New UtilService
        Dim EscolasAgrupamento As String = "(-1"
        Dim listaIDAluno As New Dictionary(Of Integer, List(Of Integer))
        Dim inLoop As Integer = 1
        Dim index As Integer = 1
        Dim lstInner As New List(Of Integer)
        Dim lstAlunos As New DALIDENT.IdentAlunoCollection
        Dim SqlStringAlunos As String = ""
        Dim oDataSet As DataSet = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
        For Each row As DataRow In oDataSet.Tables(0).Rows
            ' Unlike the guardian methods, this reads the column through row.Item and joins the
            ' text with &, not through DataRows.Try.
            EscolasAgrupamento = EscolasAgrupamento & ", " & row.Item("PK_EscolaAgrupamento")
        Next
        EscolasAgrupamento = EscolasAgrupamento + ")"

        SqlStringAlunos = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS IDAluno").
                                         From(DALENSINOBASICO.Turma.Schema).
                                         InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                         BuildSqlStatement

        ' The filters are the same as in the pre-school guardian query; only their order in the
        ' text and the selected column differ.
        SqlStringAlunos = SqlStringAlunos + "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo)" &
                                            " AND (" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasAgrupamento & ")" &
                                            " AND (" & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (1, 2, 3, 4))" &
                                            " AND (" & utilServices.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "

        ' Grouping by student key returns each student once, even with several enrolments in the
        ' year.
        SqlStringAlunos = SqlStringAlunos + "GROUP BY " + DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " "

        Dim listaAlunos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                          SqlStringAlunos, SQL.Parameter("AnoLectivo", AnoLectivo))

        For Each row As DataRow In listaAlunos.Rows
            Dim IDAluno As Integer
            IDAluno = DataRows.Try(row, "IDAluno", 0)
            ' A missing or NULL student key reads as 0 and is skipped here, whereas the guardian
            ' methods keep 0. Skipped rows do not advance inLoop, so batches still hold 999 real
            ' IDs.
            If IDAluno = 0 Then Continue For

            If inLoop = 1000 Then
                listaIDAluno.Add(index, New List(Of Integer)(lstInner))
                inLoop = 1
                index = index + 1
                lstInner.Clear()
            End If
            inLoop = inLoop + 1
            lstInner.Add(IDAluno)
        Next
        ' The final batch is always added, even when it is empty.
        listaIDAluno.Add(index, lstInner)

        ' Each batch of student IDs becomes one IN query on the identity student table, and the
        ' results are merged as in the guardian methods.
        For Each inde As Integer In listaIDAluno.Keys
            Dim lstAluno As New DALIDENT.IdentAlunoCollection
            lstAluno = DALIDENT.DB.Select.From(DALIDENT.IdentAluno.Schema) _
                                .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(listaIDAluno(inde)) _
                                .ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)

            If lstAlunos.Count = 0 Then
                lstAluno.CopyTo(lstAlunos)
            Else
                lstAlunos.AddRange(lstAluno)
            End If
        Next

        Return lstAlunos
    End Function

    ''' <summary>
    ''' Reads the home-schooling records for AnoLectivo and loads their students and guardians. The
    ''' result is Lista, which the loop leaves untouched, so callers receive an empty list whether
    ''' or not records exist.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Domestico(AnoLectivo As Integer) As List(Of DALDTOs.DTODadosAlunoMISI)
        Dim Lista As New List(Of DALDTOs.DTODadosAlunoMISI)
        ' Records are filtered on AnoLetivo, the column's own spelling, against the AnoLectivo
        ' argument.
        Dim ListaDeEnsDomestico = New DALENSINOBASICO.RegistoDeEnsinoDomesticoCollection().Where(DALENSINOBASICO.RegistoDeEnsinoDomestico.Columns.AnoLetivo, AnoLectivo).Load

        ' Returning early when there are no records avoids two IN queries with empty value lists.
        If ListaDeEnsDomestico.Count = 0 Then Return Lista

        ' Process numbers and guardian keys are collected from the records, so each value is sent
        ' to the lookups below only once.
        Dim ProcessosAlunos = ListaDeEnsDomestico.Distinct(Of Integer)(DALENSINOBASICO.RegistoDeEnsinoDomestico.Columns.NumeroDeProcesso)
        Dim IdEE = ListaDeEnsDomestico.Distinct(Of Integer)(DALENSINOBASICO.RegistoDeEnsinoDomestico.Columns.Fk_EncarregadoDeEducacao)

        ' Students are matched by process number, not by primary key. Each lookup is one IN query
        ' with no 999-ID batching.
        Dim alunos = New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.NumeroProcesso, SubSonic.Comparison.In, ProcessosAlunos).Load.GetList
        Dim EEs = New DALIDENT.EncarregadoEducacaoCollection().Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, SubSonic.Comparison.In, IdEE).Load.GetList


        For Each ensinoDom In ListaDeEnsDomestico
            Dim num = ensinoDom.NumeroDeProcesso
            Dim idEEE = ensinoDom.Fk_EncarregadoDeEducacao
            ' Each record is matched in memory to the first student with its process number and
            ' the first guardian with its key.
            Dim aluno = alunos.Find(Function(x) x.NumeroProcesso = num)
            Dim EEE = (EEs.Find(Function(x) x.Pk_EncarregadoEducacao = idEEE))

        Next

        ' No element is added above, so this always returns the empty list created at the start.
        Return Lista
    End Function


#End Region

End Class
End Namespace
