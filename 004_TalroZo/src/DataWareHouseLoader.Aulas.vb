' Produces per-class, per-period lesson counts, behaviour records and support reports for the
' warehouse load. DaNumeroAulasPrevistasDadas2 combines two aggregate queries with period slots
' built from the school-year dates or from each class's own moments. For classes that count
' lessons from summaries, it also uses professor-service totals. GetUsaSumariosTurmas decides
' which classes take that path. The behaviour and report loaders run one query per id collection
' held in PK_Matriculas or PK_Alunos and append every result to a single list.
Option Explicit On
Option Strict On
Imports DW.WareHouse
Imports InovarDal

Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports System.Threading.Tasks.Parallel
Imports TalroZo.DataWareHouseV2
Imports PrevistasDadasHelper = TalroZo.DataWareHouseV2.DataWareHouseLoaderV2.PrevistasDadasHelper
Imports TurmaMomentoSlot = TalroZo.DataWareHouseV2.DataWareHouseLoaderV2.TurmaMomentoSlot
Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Returns one row per slot per discipline of each class. For example, 2 classes without
    ''' semesters, each with 3 disciplines, give 2 × 3 slots × 3 disciplines = 18 rows. An empty or
    ''' Nothing id list returns an empty list without touching the database.
    ''' </summary>
    Private Function DaNumeroAulasPrevistasDadas2(idsTurmasRegular As List(Of Integer)) As List(Of DW.WareHouse.AulasPrevistasDadas)
        Dim list As New List(Of DW.WareHouse.AulasPrevistasDadas)
        If Not (idsTurmasRegular IsNot Nothing AndAlso idsTurmasRegular.Any()) Then
            Return list
        End If

        Dim professorService As New EnsinoBasico.ProfessorService()

        ' Planned and given lessons per class, discipline and period, reached from the enrolment
        ' line through the offer, matrix, class and discipline tables. The group-by collapses
        ' duplicate enrolment lines, and Max picks a single value from them.
        Dim result As List(Of PrevistasDadasHelper) = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                SubsonicExtensions.Group(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina"),
                SubsonicExtensions.Group(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma"),
                SubsonicExtensions.Group(DALENSINOBASICO.PrevistasDada.PeriodoColumn, "Periodo"),
                SubsonicExtensions.Max(DALENSINOBASICO.PrevistasDada.AulasPrevistasColumn, "AulasPrevistas"),
                SubsonicExtensions.Max(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso"),
                SubsonicExtensions.Max(DALENSINOBASICO.PrevistasDada.AulasDadasColumn, "AulasDadas"),
                SubsonicExtensions.Max(DALENSINOBASICO.OfertaCurricular.MaximoFaltasColumn, "MaximoFaltas")}) _
            .From(DALENSINOBASICO.PrevistasDada.Schema) _
            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.PrevistasDada.Fk_LinhaMatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(idsTurmasRegular) _
            .ExecuteTypedList(Of PrevistasDadasHelper)()
        ' Keys must match the GetKey call in the final loop. If GroupBy yields several rows for
        ' one key, only the first is kept, so ToDictionary cannot throw on duplicates.
        Dim dict As Dictionary(Of String, PrevistasDadasHelper) = result.GroupBy(Function(x) PrevistasDadasHelper.GetKey(x.Pk_Turma, x.Fk_Disciplina, x.Periodo)).ToDictionary(Function(x) x.Key, Function(z) z.First())

        ' Lists every discipline offered to each class, with no PrevistasDada join, so disciplines
        ' with no planned or given record still get rows (with zero counts).
        Dim resultHelper As List(Of PrevistasDadasHelper) = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                SubsonicExtensions.Group(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina"),
                SubsonicExtensions.Group(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma"),
                SubsonicExtensions.Max(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso"),
                SubsonicExtensions.Max(DALENSINOBASICO.OfertaCurricular.MaximoFaltasColumn, "MaximoFaltas")}) _
            .From(DALENSINOBASICO.LinhaMatricula.Schema) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(idsTurmasRegular) _
            .ExecuteTypedList(Of PrevistasDadasHelper)()

        ' Loads the school year for the loader's Year. Its three period date ranges serve classes
        ' that do not use semesters.
        Dim anoLectivo = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)

        ' Keys 1 to 3 double as PeriodoKey and are cast to PeriodsEnum in the slot loop below.
        Dim dadosMomentos = New Dictionary(Of Integer, Tuple(Of DateTime, DateTime))
        dadosMomentos(1) = Tuple.Create(anoLectivo.P1DataInicio, anoLectivo.P1DataFim)
        dadosMomentos(2) = Tuple.Create(anoLectivo.P2DataInicio, anoLectivo.P2DataFim)
        dadosMomentos(3) = Tuple.Create(anoLectivo.P3DataInicio, anoLectivo.P3DataFim)

        ' Only classes that have at least one discipline in resultHelper get slots, so a class
        ' with no offered discipline yields no rows.
        Dim idsTurmasDistinct As IEnumerable(Of Integer) = resultHelper.Distinct(DALENSINOBASICO.Turma.Columns.Pk_Turma)
        ' A lookup returns an empty sequence for an absent class, so the inner loop below just
        ' skips it.
        Dim prevHelperJoin_PK_Turma As ILookup(Of Integer, PrevistasDadasHelper) = resultHelper.ToLookup(Function(x) x.Pk_Turma)
        'automagicamente fica com todas as turmas que usam sumarios
        Dim dicUsaSumarioTurmas As Dictionary(Of Integer, Boolean) = GetUsaSumariosTurmas(idsTurmasDistinct)
        ' Keeps only the class ids whose summary flag is True.
        Dim usaSumariosTurmas As List(Of Integer) = dicUsaSumarioTurmas.Where(Function(x) x.Value).Select(Function(x) x.Key).ToList()

        'determinar para cada turma os slots
        Dim todosSlots As New List(Of TurmaMomentoSlot)
        For Each idT As Integer In idsTurmasDistinct
            Dim idTurma = idT
            Dim c = _dadosExtraLoader.GetConfigTurma(idTurma)
            ' Semester classes take their slots from their own main moments, ordered by start
            ' date. The slot key is the moment's ORM Id, so PrevistasDada.Periodo must hold that
            ' same Id for the dictionary match below to succeed.
            If c.UsaSemestres Then 'turmas momentos
                Dim dadosMomentosSemestre = (From d In c.MomentosPrincipais Order By d.Inicio).ToList()

                For Each dms In dadosMomentosSemestre
                    ' A classic period outside 1 to 3 leaves the slot as Outro, but the slot is
                    ' still added.
                    Dim periodo As DW.PeriodsEnum = DW.PeriodsEnum.Outro
                    Select Case dms.PeriodoClassico
                        Case 1
                            periodo = DW.PeriodsEnum.P1
                        Case 2
                            periodo = DW.PeriodsEnum.P2
                        Case 3
                            periodo = DW.PeriodsEnum.P3
                    End Select

                    todosSlots.Add(New TurmaMomentoSlot() With {.IdTurma = idTurma, .PeriodoKey = DirectCast(dms, OrmBase).Id, .PeriodoEnum = periodo, .DataInicio = dms.Inicio, .DataFim = dms.Fim})
                Next

            Else
                ' Classes without semesters always get exactly three slots, using the school-year
                ' period dates.
                For Each dm In dadosMomentos
                    todosSlots.Add(New TurmaMomentoSlot() With {.IdTurma = idTurma, .PeriodoKey = dm.Key, .PeriodoEnum = CType(dm.Key, DW.PeriodsEnum), .DataInicio = dm.Value.Item1, .DataFim = dm.Value.Item2})
                Next

            End If
        Next

        ' Maps each slot WindowKey to a lookup from "idTurma#idDisc" to lesson totals from
        ' summaries.
        Dim dict_DTOTotaisTurmaDisciplina_by_TURMAMOMENTOKEY As New Dictionary(Of String, ILookup(Of String, Integer))

        ' Summary totals are computed only for classes flagged by GetUsaSumariosTurmas.
        If usaSumariosTurmas.Any() Then
            Dim all = todosSlots.Where(Function(s) usaSumariosTurmas.Contains(s.IdTurma)).ToList()
            'obtem total sumario para cada turma+momento (para cada turma+momento,  para cada disc)
            'para cada disciplina apenas uma turmaDisciplina pode ter sumarios registados (garantido pelo cliente)
            For Each ts In all.GroupBy(Function(s) s.WindowKey)
                If dict_DTOTotaisTurmaDisciplina_by_TURMAMOMENTOKEY.ContainsKey(ts.Key) Then
                Else
                    ' The date range sent to the service comes from the group's first slot.
                    Dim sl = ts.First()

                    'processa cada turma momento pq o calculo depende das datas
                    Dim dto As List(Of Integer) = ts.Select(Function(s) s.IdTurma).Distinct().ToList()
                    ' A single service call covers all classes that share the window, instead of
                    ' one call per class.
                    Dim dto2 = professorService.DaTotalAulasDadasTurmasSemTurno(dto, sl.DataInicio, sl.DataFim)
                    dict_DTOTotaisTurmaDisciplina_by_TURMAMOMENTOKEY(ts.Key) = dto2.ToLookup(Function(x) x.IdTurma & "#" & x.IdDisciplina, Function(x) x.Total)

                End If

            Next

        End If

        ' Both the planned and given counts start at zero and are overwritten only when data
        ' exists for the slot.
        For Each todosSlot As TurmaMomentoSlot In todosSlots
            Dim idTurma = todosSlot.IdTurma
            For Each p In prevHelperJoin_PK_Turma(idTurma)
                Dim idDisc As Integer = p.Fk_Disciplina
                Dim nomeExtenso As String = p.NomeExtenso
                Dim maxFaltas As Double = p.MaximoFaltas

                Dim aulasDadas As Integer = 0
                Dim aulasPrevistas As Integer = 0

                ' PeriodoKey is either 1 to 3 or a moment Id, matching how the slots were built
                ' above.
                Dim key = PrevistasDadasHelper.GetKey(idTurma, idDisc, todosSlot.PeriodoKey)

                If dict.ContainsKey(key) Then
                    Dim prevDadaT = dict(key)
                    ' CInt rounds to the nearest even integer on a .5 fraction.
                    aulasDadas = CInt(prevDadaT.AulasDadas)
                    aulasPrevistas = CInt(prevDadaT.AulasPrevistas)


                End If

                'se turma usa sumarios 
                If usaSumariosTurmas.Contains(idTurma) Then
                    'verificamos se existe registo de sumarios para esta turmaDisc no momento actual
                    'vamos buscar à lista antecipadamente o numero de aulas dadas X (datas depende do slot). Os totais ja estão feitos a ignoar o turno, pq não é preciso
                    Dim dictLookup As ILookup(Of String, Integer) = Nothing
                    ' For summary-based classes, the given count from PrevistasDada is replaced
                    ' whenever the window has totals. A missing "idTurma#idDisc" key sums an empty
                    ' sequence, so it gives 0, not the stored value. The planned count is kept
                    ' either way.
                    If dict_DTOTotaisTurmaDisciplina_by_TURMAMOMENTOKEY.TryGetValue(todosSlot.WindowKey, dictLookup) Then
                        aulasDadas = dictLookup(idTurma & "#" & idDisc).Sum()
                    End If

                End If

                ' maxFaltas is rounded by CInt, so for example 2.5 becomes 2.
                list.Add(New DW.WareHouse.AulasPrevistasDadas(idTurma, nomeExtenso, todosSlot.PeriodoEnum, aulasPrevistas, aulasDadas, CInt(maxFaltas)))

            Next

        Next


        Return list

    End Function

    ''' <summary>
    ''' Returns one entry per distinct id passed in; a repeated id simply overwrites its own entry.
    ''' </summary>
    Public Function GetUsaSumariosTurmas(l As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)

        Dim result As New Dictionary(Of Integer, Boolean)

        ' Reads the school-wide UsaSumarios setting. A Nothing result, from a null value or no
        ' row, leaves the default of True.
        Dim vv As Boolean? = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Configuracao.Columns.UsaSumarios).From(DALENSINOBASICO.Configuracao.Schema).ExecuteScalar(Of Boolean?)()
        Dim configSumariosEscola As Boolean = True
        If vv.HasValue Then
            configSumariosEscola = vv.Value
        End If

        ' Each class starts from the school setting.
        For Each idTurma In l
            result(idTurma) = configSumariosEscola
            Dim c = _dadosExtraLoader.GetConfigTurma(idTurma)
            If Not c.HasSumario Then

            Else
                ' The class's own summary setting, when present, overrides the school setting in
                ' either direction.
                result(idTurma) = c.Sumario.CalculaAulasPelosSumarios

            End If

        Next
        Return result

    End Function

    Public Function DaComportamentos() As List(Of DALDTOs.DTOFinalPeriodoComportamentoDWH)

        Dim result = New List(Of DALDTOs.DTOFinalPeriodoComportamentoDWH)
        ' When carregaComportamentos is False, an empty list is returned and no query runs.
        If Not carregaComportamentos Then
            Return result
        End If

        ' Each element of PK_Matriculas is a collection of enrolment ids that goes into one In
        ' clause, so the number of queries equals the number of elements.
        For Each ids In PK_Matriculas
            ' Grouping on all six selected columns returns distinct behaviour records, with no
            ' aggregation.
            result.AddRange(DALIDENT.DB.Select(New SubSonic.Aggregate() {
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.DataColumn, "Data"),
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.GrauColumn, "Grau"),
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_MatriculaColumn, "PK_Matricula"),
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_TurmaColumn, "PK_Turma"),
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.AplicacaoOrigemColumn, "AplicacaoOrigem"),
                    SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_DisciplinaColumn, "PK_Disciplina")}) _
                .From(DALIDENT.MatriculaComportamentoAluno.Schema) _
                .Where(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Matricula).In(ids) _
                .ExecuteTypedList(Of DTOFinalPeriodoComportamentoDWH)())

        Next

        Return result

    End Function

    Public Function DaRelatoriosApoio() As List(Of LoaderHelperDataStructs.RelatorioApoio)

        Dim result = New List(Of LoaderHelperDataStructs.RelatorioApoio)
        ' Unlike DaComportamentos, this method has no flag check. Each element of PK_Alunos is a
        ' collection of student ids used in a single In clause.
        For Each ids In PK_Alunos
            ' Grouping by date, text and support-sheet key removes duplicate reports. The filter
            ' keeps only sheets for the loader's Year.
            result.AddRange(DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                    SubsonicExtensions.Group(DALENSINOBASICO.RelatoriosApoio.DataRelatorioColumn, "Data"),
                    SubsonicExtensions.Group(DALENSINOBASICO.RelatoriosApoio.TextoColumn, "Relatorio"),
                    SubsonicExtensions.Group(DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn, "PK_Apoio")}) _
                .From(DALENSINOBASICO.FichaApoio.Schema) _
                .InnerJoin(DALENSINOBASICO.RelatoriosApoio.Fk_FichaApoioColumn, DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn) _
                .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).In(ids).And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(Year) _
                .ExecuteTypedList(Of LoaderHelperDataStructs.RelatorioApoio)())
        Next

        Return result

    End Function


End Class
