' Reads and updates lesson summaries: who taught a class on a day, whether a timetable event has
' its summary, counts, next summary numbers, weekend summaries, signing teachers, and moving a
' summary to a new date and time. Each query joins SubSonic column names into parameterised SQL,
' runs it through SQL.Q on BdItem.Inovar, and maps the DataTable with FirstCell, ToTypedList or a
' row loop. GetSummaryEventStatus is the core: the two smaller overloads wrap their schedule in a
' DTOHorarioDocenteConjunto, and the core picks a summary lookup by the kind of event. The three
' GravaMomento methods run in one order: load the record, return if it doesn't exist, log it,
' update dependent absences where there are any, then overwrite date and times and save.
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.Profissional
Imports i9
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataTables
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Sumarios
Imports TalroZo.EnsinoBasico.PresencasProfessor

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' Returns distinct rows of day, start, end, discipline, option group, shift, class and
        ''' teacher for the class's summaries on one date. The inner joins to OfertaCurricular and
        ''' MatrizCurricular keep only summaries whose discipline is in the class's curriculum
        ''' matrix. The left join to OfertaTurno keeps summaries with no shift, and ISNULL reports
        ''' their NumeroTurno and PK_OfertaTurno as 0. Only dia.Date is sent and matched through
        ''' SQLDateEqual, so the time part of the argument has no effect.
        ''' </summary>
        Public Function ListarQuemOcupaEQuandoOsSumariosDaTurmaDoDia(ByVal pkTurma As Integer, ByVal dia As DateTime) As List(Of DTOSumarioQuemEQuando)
            Dim u As New UtilService
            Using dt As DataTable = SQL.Q(BdItem.Inovar, "SELECT DISTINCT " & ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia, " & ProfessorSumario.HoraInicioColumn.QualifiedName & " HoraInicio, " & ProfessorSumario.HoraTermoColumn.QualifiedName & " HoraTermo, " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " PK_Disciplina, " & MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar, ISNULL(" & OfertaTurno.NumeroColumn.QualifiedName & " ,0) NumeroTurno, ISNULL(" & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " ,0) PK_OfertaTurno, " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " PK_Turma, " _
                & ProfessorSumario.Fk_ProfessorColumn.QualifiedName & " PK_Professor FROM " & Tables.ProfessorSumario & " JOIN " & Tables.OfertaCurricular & " ON " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " LEFT JOIN " & Tables.OfertaTurno & " ON " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " WHERE " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & " AND " & u.SQLDateEqual(ProfessorSumario.DataSumarioColumn.QualifiedName, "@dia"), Parameter("pkTurma", pkTurma), Parameter("dia", dia.Date))
                Return UtilService.ToTypedList(Of DTOSumarioQuemEQuando)(dt)
            End Using
        End Function

        ''' <summary>
        ''' Gets a summary event status (has sumarios but he teacher didn't dit his calendar or no summary but a event by HorarioMae == Red in Docente/Horario).
        ''' </summary>
        ''' <param name="schedule">Schedule event.</param>
        ''' <param name="marcaSubstituicoes">When the target user (.schedule.FK_Professor) is from the MatRoll/Substitution (.FK_ProfessorQueFoiSubstituido), we will mark as summary only if FK_ProfessorQueFoiSubstituido is in.</param>
        Public Function GetSummaryEventStatus(ByVal schedule As DTOHorarioDocenteConjunto, Optional marcaSubstituicoes As Boolean = False, Optional ParaHorarioTurma As Boolean = False) As EventStatus
            ' Each branch below sets some of IsFilled, IsFilledByAdmin, IsFilledWithTask and Id.
            ' Any flag a branch doesn't touch keeps its default. IsMissed is set after the
            ' branches for every kind of event.
            Dim es As New EventStatus()
            Dim ps As New PresencaService()

            ' The checks run in order, so a schedule that is a cargo (non-teaching activity) is
            ' never treated as a student-group, support or ordinary class event.
            If schedule.ECargo() Then
                Dim s = Get_SumarioCargo(schedule.FK_Professor, schedule.FK_ActividadeNaoLectiva, schedule.FK_Turma, schedule.Dia, schedule.HoraInicio, schedule.FK_ProfessorActividadeNaoLectiva)
                ' A summary was found when its primary key is positive; 0 means there is no
                ' summary.
                es.IsFilled = (s.PK_SumarioActividadeNaoLectiva > 0)
                ' For summaries without numbering, IsFilledByAdmin copies IsFilled; otherwise it
                ' keeps its default.
                If s.sumarioSemNumeracao Then
                    es.IsFilledByAdmin = es.IsFilled
                End If
                es.Id = s.PK_SumarioActividadeNaoLectiva
            ElseIf schedule.EDisciplinaAlunos() Then
                ' Artistic-education group lessons set only IsFilled; Id and the admin flag stay
                ' at their defaults.
                Dim s = (New EnsinoArtistico.ArtisticoService()).Get_SumarioAlunosGrupo(schedule.FK_Professor, schedule.FK_Disciplina, schedule.FK_HorarioAlunosDisciplinaProfessor, schedule.Dia, schedule.HoraInicio, schedule.HoraTermo)
                es.IsFilled = (s.PK_ProfessorSumario > 0)
            ElseIf schedule.EApoio() Then
                ' Support sessions from Inovar9 are looked up through the professional subsystem,
                ' which also needs the school year. All other origins use the local
                ' Get_SumarioApoioIndividual.
                If schedule.AplicacaoOrigem = AppItem.Inovar9 Then
                    If SubSistema.TemProfissional(False) Then
                        Dim s = New GLOBAL_.Profissional.ProfissionalApoiosService()

                        ' The school year is found from a range that starts and ends on
                        ' schedule.Dia.
                        Dim anoLectivo = GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaAnoLectivoEntreDatas(schedule.Dia, schedule.Dia)

                        ' Groups are checked in order and the loop stops at the first group with a
                        ' filled summary. Example: group A has no summary (key 0) and group B has
                        ' key 17, so the result is IsFilled True and Id 17. If no group is filled,
                        ' es keeps the values of the last group that returned a result.
                        For Each grupo In schedule.Grupos
                            Dim sumarios = s.Get_SumarioApoioIndividual(schedule.FK_Professor, schedule.FK_Disciplina, grupo, schedule.Dia, schedule.HoraInicio, anoLectivo, False)
                            ' A Nothing result leaves es unchanged for that group.
                            If sumarios IsNot Nothing Then
                                es.IsFilled = sumarios.Pk_SumarioApoio > 0
                                If sumarios.SemNumeracao Then
                                    es.IsFilledByAdmin = es.IsFilled
                                End If
                                es.Id = sumarios.Pk_SumarioApoio
                                If es.IsFilled Then
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' With no professional subsystem, an Inovar9 support event always reports
                        ' unfilled with Id 0.
                        es.IsFilled = False
                        es.Id = 0
                    End If
                Else
                    ' The same first-filled-wins loop, but the local lookup's result is used
                    ' without a Nothing check.
                    For Each grupo In schedule.Grupos
                        Dim sumario = Get_SumarioApoioIndividual(schedule.FK_Professor, schedule.FK_Disciplina, grupo, schedule.Dia, schedule.HoraInicio)

                        es.IsFilled = (sumario.Pk_SumarioApoio > 0)
                        If sumario.sumarioSemNumeracao Then
                            es.IsFilledByAdmin = es.IsFilled
                        End If
                        es.Id = sumario.Pk_SumarioApoio

                        If es.IsFilled Then
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Ordinary lessons are checked once for each shift tuple in schedule.OfertaTurno.
                ' Adult-education lookups use only o.Item1; other origins pass o.Item2 and o.Item1
                ' to Get_SumarioNormal.
                For Each o In schedule.OfertaTurno
                    Dim s As DTOSumarios
                    If schedule.AplicacaoOrigem = AppItem.EducacaoFormacaoAdultos Then
                        s = EducacaoFormacaoAdultos.SumarioService.Get_Sumario(schedule.FK_Disciplina, o.Item1, schedule.Dia, schedule.HoraInicio, schedule.HoraTermo)
                    Else
                        s = Get_SumarioNormal(
                            schedule.FK_Disciplina,
                            o.Item2,
                            o.Item1,
                            schedule.Dia,
                            schedule.HoraInicio,
                            schedule.HoraTermo
                           )
                    End If
                    ' For the class timetable, every tuple needs a summary: the first one without
                    ' a summary sets IsFilled False and ends the loop. Example: tuple X has key 5
                    ' and tuple Y has key 0, so IsFilled ends False while Id stays 5 from X.
                    If ParaHorarioTurma Then
                        If s.PK_ProfessorSumario = 0 Then
                            es.IsFilled = False
                            Exit For
                        Else
                            es.IsFilled = True

                            ' A summary with an addendum is marked IsFilledWithTask. A summary
                            ' without one keeps whatever value the flag already had.
                            Dim temAdenda = AdendaConsultaService.SumarioComAdenda(s.PK_ProfessorSumario, AppItem.Inovar)
                            If temAdenda Then
                                es.IsFilledWithTask = True
                            End If

                            es.Id = s.PK_ProfessorSumario
                        End If
                    Else
                        ' If the summary has no teacher list, its single FK_Professor is added, so
                        ' the membership test below also works for summaries with one teacher.
                        If Not s.FKs_Professor.Any Then
                            s.FKs_Professor.Add(s.FK_Professor)
                        End If

                        ' With marcaSubstituicoes, the teacher who was substituted also counts as
                        ' an author, so that teacher's schedule shows the lesson as filled.
                        If marcaSubstituicoes Then
                            s.FKs_Professor.Add(s.FK_ProfessorQueFoiSubstituido)
                        End If

                        ' If the schedule's teacher is not among the summary's teachers, the event
                        ' is unfilled and the loop stops, even if earlier tuples matched.
                        If Not s.FKs_Professor.Contains(schedule.FK_Professor) Then
                            ' Chefe não foi como dador de aulas.
                            es.IsFilled = False
                            Exit For
                        Else
                            es.IsFilled = True

                            ' Summaries without numbering skip the addendum lookup, so
                            ' IsFilledWithTask is never set through this path.
                            If s.sumarioSemNumeracao Then
                                es.IsFilledByAdmin = True
                                'No caso do sumário número da responsabilidade do admin não permitimos que o professor adicione tarefas, 
                                'por isso marcamos com sumário como cumprido e não perguntamos à DGE se o tinha feito
                            Else

                                Dim temAdenda = AdendaConsultaService.SumarioComAdenda(s.PK_ProfessorSumario, AppItem.Inovar)
                                If temAdenda Then
                                    es.IsFilledWithTask = True
                                End If
                            End If
                            es.Id = s.PK_ProfessorSumario

                        End If
                    End If


                Next
            End If

            ' Fill in expected presence.
            ' No presences means no recorded summary though.
            es.IsMissed = (Not ps.GetIfTeacherCanDoSummary(
                schedule.Dia,
                schedule.HoraInicio,
                schedule.HoraTermo,
                schedule.FK_Disciplina,
                schedule.NumeroTurno,
                schedule.FK_Turma,
                schedule.FK_GrupoOpcaoDisciplinar,
                schedule.FK_TipoDisciplina,
                schedule.FK_Professor,
                schedule.GrupoApoio,
                schedule.FK_ActividadeNaoLectiva,
                AppItem.Inovar
            ))
            ' IsMissed is worked out independently of IsFilled, so one event can be both filled
            ' and missed.
            Return es
        End Function

        ''' <summary>
        ''' Same as calling the core overload with substitution marking and class-timetable mode
        ''' both off.
        ''' </summary>
        Public Function GetSummaryEventStatus(ByVal schedule As DTOHorarioDocente) As EventStatus
            Return GetSummaryEventStatus(New DTOHorarioDocenteConjunto(schedule), False, False)
        End Function

        ''' <summary>
        ''' Only substitution marking can be chosen here; class-timetable mode is always off.
        ''' </summary>
        Public Function GetSummaryEventStatus(ByVal schedule As DTOHorario, Optional ByVal marcaSubstituicoes As Boolean = False) As EventStatus
            Return GetSummaryEventStatus(New DTOHorarioDocenteConjunto(schedule), marcaSubstituicoes, False)
        End Function

        ''' <summary>
        ''' Counts a teacher's non-teaching-activity summaries dated between the two days, limited
        ''' to the given classes. BETWEEN includes both ends, and only the date parts are sent. The
        ''' class ids are written into the SQL by BuildIN instead of being passed as parameters.
        ''' </summary>
        Public Function DaContagemSumariosNaoLectivosDoDocenteETurmas(ByVal professorId As Integer, ByVal turmasId As IEnumerable(Of Integer), dataInicio As DateTime, dataTermo As DateTime) As Integer
            Using dt As DataTable = SQL.Q(BdItem.Inovar, DB.Select("COUNT(" & SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva & ") NSumarios").From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement & " WHERE " &
                                                  SumariosActividadesNaoLectiva.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo" &
                                                  " AND " & SumariosActividadesNaoLectiva.Columns.Fk_Professor & " = @professorId" &
                                                  " AND " & SumariosActividadesNaoLectiva.Columns.Fk_Turma & " IN " & UtilService.BuildIN(turmasId, ""),
                                                  Parameter("dataInicio", dataInicio.Date),
                                                  Parameter("dataTermo", dataTermo.Date),
                                                  Parameter("professorId", professorId)
                                              )
                ' FirstCell returns the single COUNT cell, with 0 as the fallback.
                Return FirstCell(Of Integer)(dt, 0)
            End Using
        End Function

        <Obsolete("Movida para EnsinoBasico.Vocacional.SumarioService.DaContagemSumariosModuloVocacional", True)>
        Public Function DaContagemSumariosModuloVocacional(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal pkTurma As Integer, ByVal pkMatrizModuloVocacional As Integer) As Integer
            ' Delegates to the vocational service and returns only its NumeroEventos.
            Return (New Vocacional.SumarioService()).DaContagemSumariosModuloVocacional(dataInicio, dataTermo, pkTurma, pkMatrizModuloVocacional).NumeroEventos
        End Function

        ''' <summary>
        ''' Computes the summary number for a lesson at the given date and start hour. Only
        ''' summaries with a numbering flag of 0 or NULL count, and only those that come earlier: an
        ''' earlier date, or the same date with an earlier start hour.
        ''' </summary>
        Public Function DaNumeroSeguinteParaSumario(ByVal ofertaTurnoIds As IEnumerable(Of Integer), data As DateTime, hora As String) As Integer
            ' With no offerings the answer is 1.
            If ofertaTurnoIds.Count = 0 Then
                Return 1
            End If

            ' Single offering: the result is the offering's starting number from
            ' DaNumeroInicialSumarios (0 if it has none) plus the count of earlier numbered
            ' summaries. Example: a starting number of 10 and 4 earlier summaries give 14.
            If ofertaTurnoIds.Count = 1 Then
                Dim ProfessorServiceNovoLayout = New ProfessorServiceNovoLayout
                Dim HashOfertaIdNumeroSumarioExistentes = ProfessorServiceNovoLayout.DaNumeroInicialSumarios(ofertaTurnoIds)

                Dim dt As DataTable = SQL.Q(BdItem.Inovar,
                                            DB.Select(ProfessorSumario.Pk_ProfessorSumarioColumn.Count("Num")).From(ProfessorSumario.Schema).BuildSqlStatement &
                                            " WHERE " & ProfessorSumario.Columns.Fk_OfertaTurno & " = @idOfertaTurno " &
                                            " AND isnull(" & ProfessorSumario.Columns.SemNumeracao & ", 0) = 0 " &
                                            " AND (" & ProfessorSumario.Columns.DataSumario & " < @data " &
                                            " OR (" & ProfessorSumario.Columns.DataSumario & " = @data " &
                                            " AND " & ProfessorSumario.Columns.HoraInicio & " < @hora ))",
                                            Parameter("idOfertaTurno", ofertaTurnoIds.First),
                                            Parameter("data", data.Date),
                                            Parameter("hora", hora))

                ' Try falls back to 0 when the hash has no entry for the offering.
                Return HashOfertaIdNumeroSumarioExistentes.Try(ofertaTurnoIds.First, 0) + FirstCell(Of Integer)(dt, 0)
            Else
                ' Several offerings: earlier numbered summaries are grouped by their
                ' SumarioAulasConjuntas value. Only groups with exactly one row per offering
                ' passed are counted, and 1 is added. Example: 3 offerings, with earlier group G1
                ' having 3 rows and G2 having 2, gives a count of 1 and a result of 2. No starting
                ' number is added in this branch.
                Dim query = "SELECT COUNT(*) " &
                          " FROM (" &
                          "  SELECT " & ProfessorSumario.Columns.SumarioAulasConjuntas & ", " &
                          "  COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS NOfertasConjunto" &
                          "  FROM " & Tables.ProfessorSumario & Environment.NewLine &
                          " WHERE " & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & UtilService.BuildIN(ofertaTurnoIds, "") & " AND " &
                          "  ISNULL(" & ProfessorSumario.Columns.SemNumeracao & ", 0) = 0 " & " AND " &
                          "  (" & ProfessorSumario.Columns.DataSumario & " < @data OR" & "    (" & ProfessorSumario.Columns.DataSumario & " = @data AND " & ProfessorSumario.Columns.HoraInicio & " < @hora)) " &
                          " GROUP BY " & ProfessorSumario.Columns.SumarioAulasConjuntas &
                          " HAVING COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") = @ofertaTurnoIds" &
                          ") AS RSum"

                Dim dt As DataTable = SQL.Q(BdItem.Inovar, query, Parameter("data", data.Date), Parameter("hora", hora), Parameter("ofertaTurnoIds", ofertaTurnoIds.Count))
                Return FirstCell(Of Integer)(dt, 0) + 1
            End If
        End Function

        ''' <summary>
        ''' Lists summaries whose date is in the range and is a Saturday or Sunday (through
        ''' SQLIsBetween), skipping rows whose class key is not positive.
        ''' </summary>
        Public Function ListarSumariosDeFinsSemana(dataInicio As DateTime, dataTermo As DateTime) As List(Of SumarioFimSemana)
            Dim l As New List(Of SumarioFimSemana)
            Dim u As New UtilService
            Using dt As DataTable = SQL.Q(BdItem.Inovar, DB.Select().From(ProfessorSumario.Schema).BuildSqlStatement &
                                          " WHERE " & u.SQLIsBetween(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermo", DayOfWeek.Saturday, DayOfWeek.Sunday) & " AND " &
                                    ProfessorSumario.Columns.Fk_Turma & " > 0",
                                          Parameter("dataInicio", dataInicio.Date),
                                          Parameter("dataTermo", dataTermo.Date)
                                         )
                ' Teacher and discipline details are loaded once for the distinct keys in the
                ' result and then looked up for each row.
                Dim professors = UtilService.DaIdentProfs(dt.Distinct(ProfessorSumario.Columns.Fk_Professor))
                Dim disciplinas = UtilService.HashDisciplinas(dt.Distinct(ProfessorSumario.Columns.Fk_Disciplina))
                Dim tu As New TurmaService
                For Each r As DataRow In dt.Rows
                    Dim idTurma As Integer = r.Try(ProfessorSumario.Columns.Fk_Turma, 0)
                    Dim prof = professors(r.Try(ProfessorSumario.Columns.Fk_Professor, 0))
                    Dim disci = disciplinas(r.Try(ProfessorSumario.Columns.Fk_Disciplina, 0))
                    ' A NULL summary date becomes 1900-01-01. The class name comes from
                    ' TurmaService, called once per row.
                    l.Add(New SumarioFimSemana With {
                             .Data = r.Try(ProfessorSumario.Columns.DataSumario, New DateTime(1900, 1, 1)),
                             .Sumario = r.Try(ProfessorSumario.Columns.DescricaoSumario),
                             .Disciplina = disci.NomeExtenso,
                             .HoraInicio = r.Try(ProfessorSumario.Columns.HoraInicio),
                             .HoraTermo = r.Try(ProfessorSumario.Columns.HoraTermo),
                             .Id_Disciplina = disci.Pk_Disciplina,
                             .Id_Professor = prof.Pk_Professor,
                             .Id_Sumario = r.Try(ProfessorSumario.Columns.Pk_ProfessorSumario, 0),
                             .Professor = prof.Nome,
                             .Id_Turma = idTurma,
                             .Turma = tu.DaNomeTurmaParaImpressao(idTurma, True)
                            })
                Next
            End Using
            Return l
        End Function

        ''' <summary>
        ''' Moves a non-teaching-activity summary to a new date and times. No absences are involved.
        ''' </summary>
        Public Sub GravaMomentoSumarioCargo(ByVal id As Integer, ByVal data As Date, ByVal horaInicio As String, ByVal horaTermo As String, ByVal user As String, ByVal ip As String)
            Dim log As New LogService(user, ip)
            Dim sumario As New DALENSINOBASICO.SumariosActividadesNaoLectiva(id)
            ' An id with no stored row makes the method do nothing: no log entry and no save.
            If sumario.IsNew Then Return
            ' The log is written before the fields change, so it holds the state before the move.
            log.SetLog(Of DALENSINOBASICO.SumariosActividadesNaoLectiva)("26DDADB3-CE45-472F-8F55-F953238F8127", sumario)

            sumario.DataSumario = data
            sumario.HoraInicio = horaInicio
            sumario.HoraTermo = horaTermo
            sumario.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub


        ''' <summary>
        ''' Moves an individual-support summary and first updates its automatic absences to the new
        ''' date and times.
        ''' </summary>
        Public Sub GravaMomentoSumarioApoioIndividual(ByVal id As Integer,
                                                      ByVal data As Date,
                                                      ByVal horaInicio As String,
                                                      ByVal horaTermo As String,
                                                      ByVal user As String,
                                                      ByVal ip As String)
            Dim log As New LogService(user, ip)

            Dim fu As New FaltasService()
            Dim sumario As New DALENSINOBASICO.SumarioApoioIndividual(id)
            If sumario.IsNew Then Return
            log.SetLog(Of DALENSINOBASICO.SumarioApoioIndividual)("4B67894D-3633-41E4-B9A4-6C15B652FB31", sumario)

            'Gravar as faltas automaticas
            fu.GravaMomentoDasFaltasApoioIndividual(sumario.Pk_SumarioApoioIndividual,
                                                    data,
                                                    horaInicio,
                                                    horaTermo,
                                                    user,
                                                    ip
                                                    )


            ' The new values are assigned only after the absences are updated.
            sumario.DataSumario = data
            sumario.HoraInicio = horaInicio
            sumario.HoraTermo = horaTermo
            sumario.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Moves a class summary together with its automatic absences.
        ''' </summary>
        Public Sub GravaMomentoSumario(ByVal id As Integer, ByVal data As Date, ByVal horaInicio As String, ByVal horaTermo As String, ByVal user As String, ByVal ip As String)
            Dim log As New LogService(user, ip)

            Dim fu As New FaltasService()
            Dim sumario As New DALENSINOBASICO.ProfessorSumario(id)
            If sumario.IsNew Then Return
            ' Logged before any change, so the entry keeps the old date and times.
            log.SetLog(Of DALENSINOBASICO.ProfessorSumario)("2F0CB90C-35F5-4747-A955-D534389AEE3E", sumario)

            'Gravar as faltas automaticas
            fu.GravaMomentoDasFaltas(sumario.Fk_OfertaTurno,
                                     sumario.DataSumario,
                                     sumario.HoraInicio,
                                     sumario.HoraTermo,
                                     data,
                                     horaInicio,
                                     horaTermo,
                                     user,
                                     ip
                                     )


            ' GravaMomentoDasFaltas above gets the old date and times, still on sumario, along
            ' with the new ones. That is why these assignments come after it; done earlier, the
            ' old and new values passed would be the same.
            sumario.DataSumario = data
            sumario.HoraInicio = horaInicio
            sumario.HoraTermo = horaTermo
            sumario.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Groups the teachers marked present on each summary dated in the range into one
        ''' SumarioQuandoAssinado per summary. The query returns one row per pairing of a summary
        ''' and a present teacher. The left join keeps summaries with no punctuality record; for
        ''' those, the punctuality type reads as 0.
        ''' </summary>
        Public Function ListarProfessoresQueAssinaramOsSumarios(dataInicio As DateTime,
                                                                dataTermo As DateTime,
                                                                ExcluirPontualidadePeloDC As Boolean) As List(Of SumarioQuandoAssinado)
            Dim l As New Dictionary(Of Integer, SumarioQuandoAssinado)
            Using dt As DataTable = SQL.Q(BdItem.Inovar, (DB.Select(
                ProfessorSumario.Columns.Pk_ProfessorSumario & " PK_Sumario",
                ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " PK_Professor",
                ProfessorSumario.DataSumarioColumn.QualifiedName & " Data",
                ProfessorSumario.HoraInicioColumn.QualifiedName & " Inicio",
                ProfessorSumario.HoraTermoColumn.QualifiedName & " Termo",
                ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " PK_Disciplina",
                ProfessorSumario.Fk_TurmaColumn.QualifiedName & " PK_Turma",
                OfertaTurno.NumeroColumn.QualifiedName & " Turno",
                ProfessorSumarioPontualidade.Fk_TipoPontualidadeSumarioColumn.QualifiedName & " FkTipoPontualidadeSumario",
                ProfessorSumarioPontualidade.PontualidadePeloDiretorCicloColumn.QualifiedName & " PontualidadePeloDC").From(ProfessorSumario.Schema).InnerJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn).LeftOuterJoin(ProfessorSumarioPontualidade.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn)
                ).BuildSqlStatement & " where " & ProfessorSumario.DataSumarioColumn.QualifiedName & " between @dataInicio and @dataTermo ",
                                 Parameter("dataInicio", dataInicio.Date),
                                 Parameter("dataTermo", dataTermo.Date)
                                      )
                For Each r As DataRow In dt.Rows
                    Dim idSumario As Integer = r.Try("PK_Sumario", 0)
                    Dim idProfessor As Integer = r.Try("PK_Professor", 0)
                    ' When asked, rows whose punctuality was set by the cycle director are
                    ' skipped. A summary whose rows are all skipped does not appear in the result.
                    If ExcluirPontualidadePeloDC Then
                        If r.Try(Of Boolean)("PontualidadePeloDC", False) Then
                            Continue For
                        End If
                    End If
                    ' Later rows for the same summary only add their teacher; date, times,
                    ' discipline, class, shift and punctuality come from the first row kept.
                    If l.ContainsKey(idSumario) Then
                        Dim profs As List(Of Integer) = l(idSumario).Professores
                        profs.Add(idProfessor)
                        l(idSumario).Professores = profs
                    Else
                        Dim dia As DateTime = r.Try(Of DateTime)("Data", New Date(1900, 1, 1))
                        Dim inicio As String = r.Try("Inicio")
                        Dim termo As String = r.Try("Termo")
                        Dim pk_Disciplina As Integer = r.Try("PK_Disciplina", 0)
                        Dim pk_Turma As Integer = r.Try("PK_Turma", 0)
                        Dim turno As Integer = r.Try("Turno", 0)
                        Dim fkTipoPontualidade As Integer = r.Try("FkTipoPontualidadeSumario", 0)
                        l(idSumario) = New SumarioQuandoAssinado With {.Dia = dia, .HoraInicio = inicio, .HoraTermo = termo, .PK_Disciplina = pk_Disciplina, .PK_Turma = pk_Turma, .Turno = turno, .Professores = {idProfessor}.ToList, .FKTipoPontualidade = fkTipoPontualidade}
                    End If
                Next
            End Using
            Return l.Values.ToList
        End Function

        ''' <summary>
        ''' Lista o último sumário de um módulo vocacional.
        ''' </summary>
        ''' <param name="pkMatrizModuloVocacional">Chave primária da matriz vocacional</param>
        ''' <param name="pkTurma">Chave primária da turma</param>
        ''' <param name="turno">Turno</param>
        ''' <returns>Sumário</returns>
        <Obsolete("Movido para EnsinoBasico.Vocacional.SumarioService.ListarContagemSumarios", True)>
        Friend Function ListarUltimoSumario(pkMatrizModuloVocacional As Integer, pkTurma As Integer, turno As Integer) As ProfessorSumario
            ' Delegates to the vocational SumarioService and returns its result unchanged.
            Return (New Vocacional.SumarioService()).ListarUltimoSumario(pkMatrizModuloVocacional, pkTurma, turno)
        End Function
    End Class

End Namespace
