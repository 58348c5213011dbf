' Loads three sets of data for the warehouse: planned and given lesson counts per class,
' discipline and period, student behaviour records, and support report texts. The lesson counts
' come from two queries. One aggregates the recorded counts, and the other lists every discipline
' of each class even where no counts were recorded. Period slots are then built for each class,
' either from its semester configuration or from the three terms of the academic year, and one row
' is produced per slot and discipline. For classes set to count lessons from summaries, the given
' count is replaced with totals from ProfessorService. The other two methods query their tables
' batch by batch over PK_Matriculas and PK_Alunos.
Imports System.ServiceModel.Channels
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections
Imports DW.WareHouse
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2

    ''' <summary>
    ''' Returns an empty list when the id list is Nothing or empty. Otherwise it returns one row per
    ''' class slot and discipline. For example, a term-based class with 5 disciplines yields 3 × 5 =
    ''' 15 rows.
    ''' </summary>
    Private Function DaNumeroAulasPrevistasDadas2(ByVal idsTurmasRegular As List(Of Integer)) As List(Of AulasPrevistasDadas)

        Dim result As New List(Of AulasPrevistasDadas)
        If idsTurmasRegular IsNot Nothing AndAlso idsTurmasRegular.Any Then

            '
            ' Util para obter as disciplinas (a colecçao de previstas dadas pode conter correspondencias a turmas de apoio, nao queremos estes dados)
            ' 
            Dim ps As New ProfessorService
            ' Groups by discipline, class and period and takes Max of the other columns, so each
            ' key gives a single row of recorded counts. The inner joins walk from the counts
            ' through the enrolment line, shift offer, curricular offer and matrix to the class
            ' and discipline.
            Dim PrevistasDadasLista As List(Of PrevistasDadasHelper) = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina"),
                                                                                                SubsonicExtensions.Group(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma"),
                                                                                                SubsonicExtensions.Group(DALENSINOBASICO.PrevistasDada.PeriodoColumn, "Periodo"),
                                                                                                SubsonicExtensions.Max(DALENSINOBASICO.PrevistasDada.AulasPrevistasColumn, "AulasPrevistas"),
                                                                                                SubsonicExtensions.Max(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso"),
                                                                                                SubsonicExtensions.Max(DALENSINOBASICO.PrevistasDada.AulasDadasColumn, "AulasDadas"),
                                                                                                SubsonicExtensions.Max(DALENSINOBASICO.OfertaCurricular.MaximoFaltasColumn, "MaximoFaltas")) _
                .From(DALENSINOBASICO.PrevistasDada.Schema) _
                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.PrevistasDada.Fk_LinhaMatriculaColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(idsTurmasRegular) _
                .ExecuteTypedList(Of PrevistasDadasHelper)()

            ' GroupBy followed by First keeps only the first row when two rows share a key, so
            ' ToDictionary cannot fail on a duplicate key.
            Dim PrevistasDadasPorChave = PrevistasDadasLista.GroupBy(Function(x) PrevistasDadasHelper.GetKey(x.Pk_Turma, x.Fk_Disciplina, x.Periodo)).ToDictionary(Function(x) x.Key, Function(z) z.First)


            '
            ' Tecnica clean para apanhar também quando as aulas previstas nao estao registadas (du ver algum bug?)
            '
            Dim PrevistasDadasDisciplinasClean As List(Of PrevistasDadasHelper) = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina"),
                                                                                                           SubsonicExtensions.Group(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma"),
                                                                                                           SubsonicExtensions.Max(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso"),
                                                                                                           SubsonicExtensions.Max(DALENSINOBASICO.OfertaCurricular.MaximoFaltasColumn, "MaximoFaltas")) _
                .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(idsTurmasRegular) _
                .ExecuteTypedList(Of PrevistasDadasHelper)()


            ' Maps term numbers 1 to 3 to the start and end dates of the academic year. These
            ' dates are used for classes that do not use semesters.
            Dim TurmasMomentosBase As New Dictionary(Of Integer, Tuple(Of DateTime, DateTime))
            ' Loads the academic year row whose Ano matches Year. The term dates above are read
            ' from this row.
            Dim ano As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)
            TurmasMomentosBase(1) = Tuple.Create(ano.P1DataInicio, ano.P1DataFim)
            TurmasMomentosBase(2) = Tuple.Create(ano.P2DataInicio, ano.P2DataFim)
            TurmasMomentosBase(3) = Tuple.Create(ano.P3DataInicio, ano.P3DataFim)

            ' These class ids come from the clean query, so a class gets slots even when it has no
            ' recorded planned or given counts.
            Dim Turmas = PrevistasDadasDisciplinasClean.Distinct(DALENSINOBASICO.Turma.Columns.Pk_Turma)
            ' Each class's disciplines come from the clean query, not the counts query. A
            ' discipline without a counts record therefore still produces a row, with zero planned
            ' and zero given lessons.
            Dim TurmasPrevistasDadasMap = PrevistasDadasDisciplinasClean.ToLookup(Function(x) x.Pk_Turma)

            ' Resolves the summary setting once per class, so the slot loop below does not repeat
            ' the configuration lookups.
            Dim UsaSumariosTurma As Dictionary(Of Integer, Boolean) = Me.GetUsaSumariosTurmas(Turmas)

            ' Only classes whose resolved setting is True have their given lessons recalculated
            ' from summaries.
            Dim idsByConfigSum = (From turma In UsaSumariosTurma
                                  Where turma.Value = True
                                  Select turma.Key).ToList

            '
            ' Para todas as turmas, consideramos uma slot para cada período (semestre ou trimestre)
            '
            Dim TurmasMomentosSlotsOld As New List(Of TurmaMomentoSlot)

            For Each IDTurma In Turmas

                Dim ID As Integer = IDTurma
                ' The class configuration decides whether slots follow its own main moments or the
                ' year's three terms.
                Dim Config As ConfigTurma = Me._dadosExtraLoader.GetConfigTurma(ID)

                If Config.UsaSemestres Then
                    ' Slots are added in order of start date. PeriodoKey takes the moment's Id,
                    ' and PeriodoClassico 1, 2 or 3 picks First, Second or Third; any other value
                    ' leaves AllYear.
                    For Each p In Config.MomentosPrincipais.OrderBy(Function(x) x.Inicio)
                        Dim periodo = DW.PeriodsEnum.AllYear
                        Select Case p.PeriodoClassico
                            Case 1
                                periodo = DW.PeriodsEnum.First
                            Case 2
                                periodo = DW.PeriodsEnum.Second
                            Case 3
                                periodo = DW.PeriodsEnum.Third
                        End Select
                        TurmasMomentosSlotsOld.Add(New TurmaMomentoSlot With {.IdTurma = ID, .PeriodoKey = p.Id, .PeriodoEnum = periodo, .DataInicio = p.Inicio, .DataFim = p.Fim})
                    Next

                Else

                    ' caso contrario, trimestres
                    For Each p In TurmasMomentosBase

                        ' The term number 1 to 3 is both the PeriodoKey and, cast directly, the
                        ' PeriodsEnum value. It is also the Periodo part of the key used to find
                        ' the recorded counts.
                        TurmasMomentosSlotsOld.Add(New TurmaMomentoSlot With {.IdTurma = ID, .PeriodoKey = p.Key, .PeriodoEnum = CType(p.Key, DW.PeriodsEnum), .DataInicio = p.Value.Item1, .DataFim = p.Value.Item2})

                    Next

                End If

            Next
            '
            ' Para recuperar informaçao dos totais de aulas dadas por sumarios
            '
            Dim SumariosPorWindow As New Dictionary(Of String, Linq.ILookup(Of String, Integer))


            If idsByConfigSum.Any Then
                ' Only slots of classes that count lessons from summaries need summary totals.
                Dim SlotsSumarios = TurmasMomentosSlotsOld.Where(Function(x) idsByConfigSum.Contains(x.IdTurma)).ToList

                '
                ' Criar os totais de sumarios por windows (por habilidade muita pensada isto)
                '


                For Each Window In SlotsSumarios.GroupBy(Function(s) s.WindowKey)

                    If SumariosPorWindow.ContainsKey(Window.Key) Then
                        '
                        ' Ja fizemos, skip!!
                        '
                    Else
                        ' The first slot's dates are used for the whole group, so every class
                        ' sharing a WindowKey is queried with those same dates.
                        Dim refSlot = Window.First()
                        Dim lstIds = Window.Select(Function(s) s.IdTurma).Distinct.ToList

                        ' One call covers all classes in the window instead of one call per class.
                        Dim totaisWindow = ps.DaTotalAulasDadasTurmasSemTurno(lstIds, refSlot.DataInicio, refSlot.DataFim)

                        ' Totals are keyed as "class#discipline". A lookup can hold several totals
                        ' under one key, and these are summed when read.
                        SumariosPorWindow(Window.Key) = totaisWindow.ToLookup(Function(x) x.IdTurma & "#" & x.IdDisciplina, Function(k) k.Total)

                    End If

                Next


            End If

            ' Each slot is combined with every discipline of its class.
            For Each turmaSlot In TurmasMomentosSlotsOld


                ' A class id missing from the lookup gives an empty sequence, not an error, so
                ' such a slot adds no rows.
                For Each preDada In TurmasPrevistasDadasMap(turmaSlot.IdTurma)

                    Dim disciplina As Integer = preDada.Fk_Disciplina
                    Dim nomeExt As String = preDada.NomeExtenso
                    Dim maximofaltas As Double = preDada.MaximoFaltas

                    Dim aulasDadas As Integer = 0
                    Dim aulasPrevistas As Integer = 0
                    ' The key uses the slot's PeriodoKey, which is the moment Id for semester
                    ' classes and the term number otherwise.
                    Dim key As String = PrevistasDadasHelper.GetKey(turmaSlot.IdTurma, disciplina, turmaSlot.PeriodoKey)
                    ' When no counts record exists, both counts stay 0.
                    If PrevistasDadasPorChave.ContainsKey(key) Then
                        Dim dados = PrevistasDadasPorChave.Item(key)
                        ' CInt converts the aggregated Max values to Integer.
                        aulasDadas = CInt(dados.AulasDadas)
                        aulasPrevistas = CInt(dados.AulasPrevistas)
                    End If

                    '
                    ' Aulas dadas acertar através dos sumarios
                    '
                    If idsByConfigSum.Contains(turmaSlot.IdTurma) Then

                        ' Recorded given lessons are replaced only when totals were fetched for
                        ' this slot's window.
                        Dim lookUpAulasSum As Linq.ILookup(Of String, Integer) = Nothing
                        If SumariosPorWindow.TryGetValue(turmaSlot.WindowKey, lookUpAulasSum) Then
                            ' A key absent from the lookup yields an empty sequence whose Sum is
                            ' 0, so a missing discipline sets given lessons to 0. For example,
                            ' totals 12 and 8 under "45#7" give 20.
                            aulasDadas = lookUpAulasSum(turmaSlot.IdTurma & "#" & disciplina).Sum
                        End If

                    End If

                    ' CInt rounds the maximum absences to the nearest integer, sending halves to
                    ' the even number, so 4.5 becomes 4 and 5.5 becomes 6.
                    result.Add(New AulasPrevistasDadas(turmaSlot.IdTurma, nomeExt, turmaSlot.PeriodoEnum, aulasPrevistas, aulasDadas, CInt(maximofaltas)))

                Next

            Next


        End If

        Return result

    End Function


    ''' <summary>
    ''' Returns one entry per id in l. Each starts with the school-wide UsaSumarios value and is
    ''' overridden by the class configuration when it has a summary section.
    ''' </summary>
    Function GetUsaSumariosTurmas(l As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)

        Dim result As New Dictionary(Of Integer, Boolean)

        ' Verificar a configuraçao por defeito

        Dim u As Boolean? = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Configuracao.Columns.UsaSumarios).From(DALENSINOBASICO.Configuracao.Schema).ExecuteScalar(Of Boolean?)()
        ' The default is True when the configuration scalar comes back null.
        Dim DefaultConfig As Boolean = True
        If u.HasValue Then
            DefaultConfig = u.Value
        End If


        For Each t In l

            ' The default is written first, so every class gets an entry even without its own
            ' summary configuration.
            result(t) = DefaultConfig

            '
            ' Config efetiva
            '
            Dim ConfigT As ConfigTurma = _dadosExtraLoader.GetConfigTurma(t)

            ' When the class has a summary configuration, its CalculaAulasPelosSumarios value
            ' replaces the default, whether True or False.
            If ConfigT.HasSumario Then
                '
                ' O unico resultado que atrapalha a regra por defeito é quando esta explicitamente indicado que não deve utilizar sumarios
                ' Nos outros casos, deixa ficar assim
                '
                result(t) = ConfigT.Sumario.CalculaAulasPelosSumarios
            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' Returns an empty list when carregaComportamentos is False. Otherwise it runs one query per
    ''' enrolment batch in PK_Matriculas and appends the results.
    ''' </summary>
    Function DaComportamentos() As List(Of DALDTOs.DTOFinalPeriodoComportamentoDWH)

        Dim result As New List(Of DALDTOs.DTOFinalPeriodoComportamentoDWH)

        If Me.carregaComportamentos Then


            For Each lstMats In PK_Matriculas

                ' Every selected column is grouped, so rows that are identical in all six columns
                ' collapse into one.
                result.AddRange(DALIDENT.DB.Select(SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.DataColumn, "Data"),
                                                   SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.GrauColumn, "Grau"),
                                                   SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_MatriculaColumn, "PK_Matricula"),
                                                   SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_TurmaColumn, "PK_Turma"),
                                                   SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.AplicacaoOrigemColumn, "AplicacaoOrigem"),
                                                   SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_DisciplinaColumn, "PK_Disciplina")) _
                    .From(DALIDENT.MatriculaComportamentoAluno.Schema) _
                    .Where(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Matricula).In(lstMats) _
                    .ExecuteTypedList(Of DTOFinalPeriodoComportamentoDWH)())

            Next

        End If


        Return result

    End Function

    ''' <summary>
    ''' Runs one query per student batch in PK_Alunos and keeps only support records whose
    ''' AnoLectivo equals Year.
    ''' </summary>
    Function DaRelatoriosApoio() As List(Of LoaderHelperDataStructs.RelatorioApoio)

        Dim result As New List(Of LoaderHelperDataStructs.RelatorioApoio)


        For Each lstAlunos In PK_Alunos

            ' Each report is joined to its support record to get the record's key. Grouping on all
            ' three selected columns removes rows that are exact duplicates.
            result.AddRange(DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.RelatoriosApoio.DataRelatorioColumn, "Data"),
                                                      SubsonicExtensions.Group(DALENSINOBASICO.RelatoriosApoio.TextoColumn, "Relatorio"),
                                                      SubsonicExtensions.Group(DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn, "PK_Apoio")) _
                .From(DALENSINOBASICO.FichaApoio.Schema) _
                .InnerJoin(DALENSINOBASICO.RelatoriosApoio.Fk_FichaApoioColumn, DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn) _
                .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).In(lstAlunos) _
                .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(Year) _
                .ExecuteTypedList(Of LoaderHelperDataStructs.RelatorioApoio)())

        Next

        ' The rows from all student batches are returned together in a single list.
        Return result

    End Function


End Class
End Namespace
