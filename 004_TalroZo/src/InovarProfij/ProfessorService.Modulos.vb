' Serves teacher-facing queries for modular courses. It builds a class's student list for a
' teacher's module, counts lessons given per module and shift offer, assembles domain and
' parameter assessment syntheses, and resolves a grade line to its modular matrix. Each method
' builds its own SubSonic queries or raw SQL, then merges the result tables in memory through
' dictionaries and DataTable.Select lookups. DaListaParametrosDominiosAvaliacaoSintesesModulos
' calls DaIDMatrizCurricularPelaLinhaMatriculaNotaModulo to find the matrix before any of its own
' queries run. No state is kept between calls, and each method creates the service helpers it
' uses.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Resources
Imports Telerik.Reporting.Processing
Imports TalroZo.EnsinoBasico
Imports SubSonic.Schema
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared

Namespace InovarProfij
Partial Public Class ProfessorService




#Region "NovoLayout Modulos"
    ''' <summary>
    ''' Lista básica de Alunos que pertencem a uma disciplina lecionada por um Professor, em uma Turma
    ''' </summary>
    ''' <param name="pkProfessor">Primary Key do Professor</param>
    ''' <param name="pkTurma">Primary Key da Turma</param>
    ''' <param name="pkDisciplina">Primary Key da Disciplina</param>
    ''' <param name="pkOfertaTurno">Primary Key da Oferta de Turno (apenas para modular)</param>
    ''' <param name="trazDaTurmaSeDT"> 1- para Ultima checkcox Ativa a checkbox e o campo do pkprofessor nao fica null 2- Powerboard vai trazer tudo/acesso </param>
    Public Function DaListaAlunosModuloProfessor(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, excluiNF As Boolean, trazDaTurmaSeDT As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)

        Dim list As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        Dim servicoProfessor As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout
        Dim qry As SubSonic.SqlQuery
        Dim ehProfDT As Boolean = False

        Dim turma As New DALENSINOBASICO.Turma(pkTurma)

        ' The teacher's class-role check runs only when the caller asks for it. Otherwise ehProfDT
        ' stays False, so the teacher-filtered query in the Else branch is the one built.
        If trazDaTurmaSeDT = True Then
            ehProfDT = servicoProfessor.VerificaProfDTTurma(pkProfessor, pkTurma)
        End If
        ' When the role check succeeds and the class year is one of these three values, the query
        ' lists every enrolment line of the class, whichever teacher holds the module. The same
        ' list later switches off the shift-offer filter.
        Dim AdultRegTurmTurno As List(Of Integer) = ({14, 15, 16}).ToList
        If ehProfDT = True And AdultRegTurmTurno.Contains(turma.Fk_Ano) Then


            ' Starts from Matricula and walks LinhaMatriculaModulo, OfertaTurnoModulo and
            ' OfertaModular to MatrizModular and Turma. Every column is GroupBy, so duplicate join
            ' rows collapse into distinct combinations. Unlike the other branch, there is no
            ' enrolment-status filter and no teacher column.
            qry = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.MatrizModular.Fk_ModuloColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, SubSonic.AggregateFunction.GroupBy)).From(Matricula.Schema).
                InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaModular.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)


        Else
            ' Starts from OfertaModuloProfessor, so each row is tied to a teacher assignment of a
            ' module offer, then joins down to the class's enrolment lines and enrolments. Only
            ' enrolments whose Fk_SituacaoDaMatricula is in the listed set are kept. The teacher
            ' column is grouped so the teacher filter added below can apply to it.
            qry = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.OfertaModuloProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(DALENSINOBASICO.MatrizModular.Fk_ModuloColumn, SubSonic.AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, SubSonic.AggregateFunction.GroupBy)).From(OfertaModuloProfessor.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn).
                InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaModular.Fk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn).
                InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
                Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In((New List(Of Integer)({1, 6})))
        End If



        ' This filter must not run after the first branch, because that query has no
        ' OfertaModuloProfessor join. It never does: that branch needs ehProfDT = True,
        ' which is only set when trazDaTurmaSeDT is True. In the else branch the filter is also
        ' skipped when the check passed but the year is not 14–16, so every teacher's students in
        ' the class are listed.
        If (trazDaTurmaSeDT = False OrElse ehProfDT = False) Then
            qry.And(OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor)

        End If


        Dim sq As String = qry.BuildSqlStatement()


        ' Applies in both branches and drops enrolment lines whose own status is 5. This is
        ' LinhaMatriculaModulo's status, a different column from the enrolment-level status
        ' filtered in the Else branch.
        If excluiNF Then
            qry.And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
        End If

        ' Restricts the list to one shift offer only for years outside AdultRegTurmTurno; for
        ' those three years a positive pkOfertaTurno is ignored. Zero or a negative value means no
        ' restriction.
        If pkOfertaTurno > 0 And Not AdultRegTurmTurno.Contains(turma.Fk_Ano) Then
            qry.And(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).IsEqualTo(pkOfertaTurno)
        End If

        ' The loop below depends on this sort. It keeps only the first row of each student by
        ' comparing each row with the previous one.
        qry.OrderAsc(Matricula.Columns.Fk_Aluno)

        ' The query runs once here, and every later lookup works on this table.
        Dim dt As DataTable = qry.ExecuteDataSet.Tables(0)

        Dim idAluno As Integer = 0

        ' Identities and statuses are fetched once for all distinct ids in the result rather than
        ' per row, and the loop then reads them by key.
        Dim hash_identResult As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
        Dim hash_SituacaoResult As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))

        Dim turma1 As New DALENSINOBASICO.Turma(pkTurma)

        Dim utils As New GLOBAL_.UtilService

        Dim lstMatric As List(Of Integer) = dt.Distinct(Of Integer)("IDMatricula").ToList
        Dim mservices As New EnsinoBasico.MatriculaService
        ' Absence percentages for the whole class, looked up by enrolment id in the loop. An
        ' enrolment missing from the dictionary gets 0.
        Dim Hash_PercentagemFalta As Dictionary(Of Integer, Integer) = mservices.Get_PercentagemFaltas(pkTurma, 0)

        Dim fService As New EnsinoBasico.FaltasService

        ' Absence totals for just the enrolments found. As with the percentages, a missing
        ' enrolment yields 0.
        Dim HSumaFaltas As Dictionary(Of Integer, Integer) = fService.DaSomaFaltasInjustificadaJustificadasDisciplinarAlunos(lstMatric)


        ' Example: rows for students 7, 7 and 9, in that order, produce two entries, 7 from its
        ' first row and then 9. A student enrolled on several module lines therefore appears once,
        ' with the line, status and year of the first row returned.
        For Each row As DataRow In dt.Rows
            If idAluno = CType(row("IDAluno"), Integer) Then
                Continue For
            End If
            idAluno = CType(row("IDAluno"), Integer)

            ' Students without an identity record, or whose status id is missing from the status
            ' lookup, are left out of the list entirely.
            Dim ident As DALIDENT.IdentAluno = hash_identResult.Try(idAluno, Nothing)
            If ident Is Nothing Then Continue For
            Dim situacao As DALMISI.SituacaoMatricula = hash_SituacaoResult.Try(CInt(row("IDSituacao")), Nothing)
            If situacao Is Nothing Then Continue For

            ' Age stays 0 when the birth date is not a valid date. Otherwise it is computed
            ' against a reference day built from the fixed "01-09-" prefix and the class's
            ' AnoLectivo, so every student in the class is aged at the same day.
            Dim idade As Integer = 0
            If IsDate(ident.Nascimento) Then
                idade = utils.CalculaIdade(GLOBAL_.UtilService.CDateMinha(CStr(ident.Nascimento)), GLOBAL_.UtilService.CDateMinha("01-09-" & turma1.AnoLectivo))
            End If

            Dim pkmatri As Integer = CInt(row("IDMatricula"))
            ' NumeroOrdem falls back to 0 when it cannot be read. The line and year ids fall back
            ' to 0 through row.Try. Every entry is tagged AppItem.Modular.
            list.Add(New DTOAlunosDaDisciplinaDoProfessor(utils.TryGetValue(row("NumeroOrdem"), 0), idAluno, ident.Nome, idade, situacao.Abreviatura, ident.NumeroProcesso, pkmatri, row.Try("IDLinhaMatricula", 0), pkTurma, row.Try("IDAnoEscolar", 0), Hash_PercentagemFalta.Try(pkmatri, 0), situacao.Pk_SituacaoMatricula, HSumaFaltas.Try(pkmatri, 0), AppItem.Modular))
        Next

        Return list

    End Function

    Public Function DaTotalAulasDadasDisciplinasTurmaModulo(pksDisciplina As List(Of Integer), pkTurma As Integer, dataInicio As Date, dataFim As Date) As DataTable
        ' Counts summaries per module and shift offer, aliasing the columns as Fk_Disciplina and
        ' Pk_OfertaTurno. It adds a constant 0 Fk_GrupoOpcaoDisciplinar column that is filled in
        ' below. Only summaries with MateriaDaModulo = 1 inside the date range are counted;
        ' CONVERT style 105 is SQL Server's dd-mm-yyyy. The module ids are written into the SQL
        ' through BuildIN, while the class and dates travel as parameters.
        Dim SQL As String = "SELECT COUNT(" & DALENSINOBASICO.ProfessorSumarioModulo.Columns.Pk_ProfessorSumario & ") NSumarios, " & _
                            DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Modulo & " Fk_Disciplina, " & _
                            DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo & " Pk_OfertaTurno, 0 Fk_GrupoOpcaoDisciplinar " & _
                            "FROM " & DALENSINOBASICO.Tables.ProfessorSumarioModulo & " " & _
                            "WHERE " & DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Modulo & " IN " & _
                                GLOBAL_.UtilService.BuildIN(pksDisciplina, "") & " AND " & _
                                DALENSINOBASICO.ProfessorSumarioModulo.Columns.MateriaDaModulo & " = 1 AND " & _
                                DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Turma & " = @pkTurma  AND " & _
                                DALENSINOBASICO.ProfessorSumarioModulo.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,@dataInicio,105) AND CONVERT(DATETIME,@dataFim,105) " & _
                            "GROUP BY " & DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Modulo & ", " & _
                                DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo

        Dim utils As New GLOBAL_.UtilService

        ' Both bounds are passed as dates with their time of day removed.
        Dim dt As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, SQL, Parameter(Of Integer)("pkTurma", pkTurma),
                                {Parameter(Of Date)("dataInicio", dataInicio.Date),
                                 Parameter(Of Date)("dataFim", dataFim.Date)})

        ' Looks up the option group of each shift offer found in the counts, reaching
        ' MatrizModular's Fk_GrupoOpcaoModular through OfertaModular.
        Dim dtGOM As DataTable = DB.Select(New SubSonic.Aggregate(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo, "Pk_OfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                           New SubSonic.Aggregate(MatrizModular.Columns.Fk_GrupoOpcaoModular, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy)).
                    From(OfertaTurnoModulo.Schema).
                    InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                    InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                    Where(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).In(dt.Distinct(Of Integer)("Pk_OfertaTurno")).
                    ExecuteDataSet.Tables(0)

        ' Copies the group onto each count row. A row whose offer has no match keeps the 0 from
        ' the SQL, and if several group rows share an offer, the first one is used.
        For Each row As DataRow In dt.Rows
            Dim rows() As DataRow = dtGOM.Select("Pk_OfertaTurno = " & row.Try("Pk_OfertaTurno", 0))
            If rows.Length = 0 Then Continue For
            row("Fk_GrupoOpcaoDisciplinar") = rows(0)("Fk_GrupoOpcaoDisciplinar")
        Next
        ' Marks the in-memory edits as accepted, so the returned table does not carry them as
        ' pending changes.
        dt.AcceptChanges()
        Return dt
    End Function


    Public Function DaListaParametrosDominiosAvaliacaoSintesesModulos(pkLinhaMatriculaNota As Integer, periodo As Integer, anoLectivo As Integer) As List(Of DTOSintesesParametrosDominiosAvaliacao)
        Dim utils As New GLOBAL_.UtilService
        Dim listComplet As New List(Of DTOParametroCurriculoDisciplina) ' lista onde entram todos os dado que forem necessarios acrescentar a expecifica
        Dim lista As New List(Of DTOSintesesParametrosDominiosAvaliacao)

        ' Resolved first because both the domain list and the parameter query are filtered by this
        ' matrix id.
        Dim idMatrizCurricular As Integer = DaIDMatrizCurricularPelaLinhaMatriculaNotaModulo(pkLinhaMatriculaNota)

        Dim Areas As List(Of DTOAreasParametrosCurriculos) = DaListaDominiosModulo(idMatrizCurricular, anoLectivo)
        Dim listIDsAreas As List(Of Integer) = (From item In Areas Select item.Pk_AreaParametroCurriculoDisciplina).ToList

        ' Domain-level grades already stored for this grade line and period, limited to the areas
        ' returned above.
        Dim dt_ProSintAvalDom As DataTable = DB.Select(
            ProfessorSintesesDominiosAvaliacaoModulo.Columns.Pk_ProfessorSinteseDominioAvaliacaoModulos & " AS PK",
            ProfessorSintesesDominiosAvaliacaoModulo.Columns.Nota & " AS Avaliacao",
            ProfessorSintesesDominiosAvaliacaoModulo.Columns.NotaDescricao & " AS AvaliacaoDescricao",
            ProfessorSintesesDominiosAvaliacaoModulo.Columns.NotaPositiva & " AS AvaliacaoPositiva",
            ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_AreaParametroCurriculoModulo & " AS Fk_Area").From(ProfessorSintesesDominiosAvaliacaoModulo.Schema).
        Where(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_LinhaMatriculaNotaModulo).IsEqualTo(pkLinhaMatriculaNota).
        And(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Periodo).IsEqualTo(periodo).
        And(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_AreaParametroCurriculoModulo).In(listIDsAreas).ExecuteDataSet.Tables(0)

        ' Every parameter of the matrix for the given school year within those areas. Its ids
        ' drive the parameter-grade query.
        Dim dtAllParams As DataTable = DB.Select(
            ParametroCurriculoModulo.Columns.Pk_ParametroCurriculoModulo,
            ParametroCurriculoModulo.Columns.Fk_AreaParametroCurriculoModulo,
            ParametroCurriculoModulo.Columns.Parametro).From(ParametroCurriculoModulo.Schema).
            Where(ParametroCurriculoModulo.Columns.Fk_MatrizModular).IsEqualTo(idMatrizCurricular).
            And(ParametroCurriculoModulo.Columns.Fk_AreaParametroCurriculoModulo).In(listIDsAreas).
            And(ParametroCurriculoModulo.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).
            ExecuteDataSet.Tables(0)

        ' Parameter-level grades for this grade line and period, ordered by Nota descending before
        ' they are matched to parameters below.
        Dim dtProSSintesesAvalParams As DataTable = DB.Select(
            ProfessorSintesesAvaliacaoModulo.Columns.Pk_ProfessorSinteseAvaliacao & " AS PK",
            ProfessorSintesesAvaliacaoModulo.Columns.Nota & " AS Avaliacao",
            ProfessorSintesesAvaliacaoModulo.Columns.NotaDescricao & " AS AvaliacaoDescricao",
            ProfessorSintesesAvaliacaoModulo.Columns.NotaPositiva & " AS AvaliacaoPositiva",
            ProfessorSintesesAvaliacaoModulo.Columns.Fk_ParametroCurriculoModulo & " AS FK_Parametro").
            From(ProfessorSintesesAvaliacaoModulo.Schema).
            Where(ProfessorSintesesAvaliacaoModulo.Columns.Fk_LinhaMatriculaNota).IsEqualTo(pkLinhaMatriculaNota).
            And(ProfessorSintesesAvaliacaoModulo.Columns.Periodo).IsEqualTo(periodo).
            And(ProfessorSintesesAvaliacaoModulo.Columns.Fk_ParametroCurriculoModulo).In(dtAllParams.Distinct(Of Integer)(ParametroCurriculoModulo.Columns.Pk_ParametroCurriculoModulo)).
            OrderDesc(ProfessorSintesesAvaliacaoModulo.Columns.Nota).ExecuteDataSet.Tables(0)

        ' The output is flat. Each area adds one header entry (flag True, ordered by OrdemArea)
        ' followed by its parameters (flag False, order 0, text prefixed with "  » "), following
        ' the order of the Areas list.
        For Each area As DTOAreasParametrosCurriculos In Areas
            Dim Pk_ProSinAvalDisc As Integer = 0
            Dim avaliacaoDescricao As String = "" ' Descricao da nota 
            Dim avaliacaoPositiva As Boolean = False
            Dim avaliacaoTexto As String = "" 'dado do professor

            ' Only the first matching domain row is used. With none, the header entry carries PK 0
            ' and empty grade values.
            Dim dr_PPS() As DataRow = dt_ProSintAvalDom.Select("Fk_Area = " & area.Pk_AreaParametroCurriculoDisciplina) ' select da row do dominio da area
            If dr_PPS.Length > 0 Then
                Pk_ProSinAvalDisc = utils.TryGetValue(dr_PPS(0)("PK"), 0)
                avaliacaoTexto = dr_PPS(0).Try("Avaliacao")
                avaliacaoDescricao = dr_PPS(0).Try("AvaliacaoDescricao")
                avaliacaoPositiva = dr_PPS(0).Try("AvaliacaoPositiva", False)
                ' When no description was stored, the grade text doubles as the description.
                If avaliacaoDescricao = "" Then
                    avaliacaoDescricao = avaliacaoTexto
                End If
            End If

            Dim text As String = area.DescricaoArea
            ' An area with an empty description is shown as "Sem Dominio", while the raw empty
            ' description is still passed on in the area field.
            If area.DescricaoArea = "" Then text = "Sem Dominio"
            lista.Add(New DTOSintesesParametrosDominiosAvaliacao(Pk_ProSinAvalDisc, pkLinhaMatriculaNota, area.Pk_AreaParametroCurriculoDisciplina, text, avaliacaoDescricao, True, area.DescricaoArea, avaliacaoTexto, avaliacaoPositiva, avaliacaoDescricao, area.OrdemArea))

            ' Parameters are matched to the area through the same Fk_AreaParametroCurriculoModulo
            ' column the query selected.
            Dim rows() As DataRow = dtAllParams.Select(ParametroCurriculoModulo.Columns.Fk_AreaParametroCurriculoModulo & " = " & area.Pk_AreaParametroCurriculoDisciplina)
            For Each row As DataRow In rows
                Dim Pk_ProSinAvalParam As Integer = 0
                Dim avaliacaoDescricaoParam As String = "" ' Descricao da nota 
                Dim avaliacaoTextoParam As String = ""
                Dim avaliacaoPositivaParam As Boolean = False

                ' Uses the same first-match rule and description fallback as the domain, this time
                ' per parameter id.
                Dim dr_PPS2() As DataRow = dtProSSintesesAvalParams.Select("FK_Parametro = " & CInt(row(ParametroCurriculoModulo.Columns.Pk_ParametroCurriculoModulo)))
                If dr_PPS2.Length > 0 Then
                    Pk_ProSinAvalParam = utils.TryGetValue(dr_PPS2(0)("PK"), 0)
                    avaliacaoTextoParam = dr_PPS2(0).Try("Avaliacao")
                    avaliacaoDescricaoParam = dr_PPS2(0).Try("AvaliacaoDescricao")
                    avaliacaoPositivaParam = dr_PPS2(0).Try("AvaliacaoPositiva", False)
                    If avaliacaoDescricaoParam = "" Then
                        avaliacaoDescricaoParam = avaliacaoTextoParam
                    End If
                End If
                ' Parameter rows carry their own grade text and description, and, in the area
                ' position, their domain's grade description.
                lista.Add(New DTOSintesesParametrosDominiosAvaliacao(Pk_ProSinAvalParam, pkLinhaMatriculaNota, row.Try(ParametroCurriculoModulo.Columns.Pk_ParametroCurriculoModulo, 0), "  » " & row.Try(ParametroCurriculoModulo.Columns.Parametro), avaliacaoDescricaoParam, False, area.DescricaoArea, avaliacaoTextoParam, avaliacaoPositivaParam, avaliacaoDescricao, 0))
            Next

        Next


        Return lista
    End Function

    ''' <summary>
    ''' Follows the grade line up through its enrolment line, shift offer and modular offer to the
    ''' modular matrix, and returns the matrix id.
    ''' </summary>
    Public Function DaIDMatrizCurricularPelaLinhaMatriculaNotaModulo(pkLinhaMatriculaNota As Integer) As Integer

        Dim dt As DataTable
        Dim idMatrizCurricular As Integer = 0

        dt = DB.Select(MatrizModular.Columns.Pk_MatrizModular). _
        From(LinhaMatriculaNotasModulo.Schema).
        InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, LinhaMatriculaNotasModulo.Fk_LinhaMatriculaModuloColumn).
        InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
        InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
        InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
        Where(LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo).IsEqualTo(pkLinhaMatriculaNota).ExecuteDataSet.Tables(0)

        ' Takes the first cell of the result, with 0 given as the fallback for when the grade line
        ' does not resolve.
        idMatrizCurricular = dt.FirstCell(Of Integer)(0)

        Return idMatrizCurricular
    End Function

#End Region


End Class
End Namespace
