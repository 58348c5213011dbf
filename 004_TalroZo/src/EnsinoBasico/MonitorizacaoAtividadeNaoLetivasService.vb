' Finds non-teaching-activity timetable blocks in a date window that have a teacher absence, no
' summary, or no summary tied to the block's teacher, and turns each one into a
' SumariosService.EventoEmFalta. Each of the two shared functions serves a different application
' origin, and both follow the same path. They load the Horario rows, prefetch in-memory
' dictionaries keyed by id for activities, disciplines, teachers, classes, year names and schools,
' and build lookup objects for summaries and absences over the same window. They then walk each
' row through optional deadline filters, the absence check and two ordered summary checks. Nothing
' is shared between calls, since every call builds its own caches and configuration object.
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports InovarDal.DALIDENT


Namespace EnsinoBasico
    ''' <summary>
    ''' Stateless holder of the two shared queries, so callers use the functions without creating an
    ''' instance.
    ''' </summary>
    Public Class MonitorizacaoAtividadeNaoLetivasService

        ''' <summary>
        ''' Returns one event per Horario block of origin 0 or Blimunda that is still flagged after
        ''' all filters, in the order the rows come back. pkProfessor 0 means every teacher.
        ''' dataTermoMinima is both the query's upper bound and the cutoff a block must end before.
        ''' </summary>
        Public Shared Function Get_EventoEmFaltaActividadesNaoLectivasRegular(dataInicio As Date, dataTermoMinima As Date, ignorarRegistosComFaltaProfessor As Boolean, anolectivo As Integer, valida_DiasMinutos_e_NovoLimite As Boolean, Optional pkProfessor As Integer = 0) As List(Of SumariosService.EventoEmFalta)
            Dim util As New UtilService
            ' The ISNULL(...,0) > 0 test drops blocks with a null or zero activity key, so only
            ' non-teaching-activity blocks are loaded. Origin 0 is accepted alongside Blimunda.
            Dim sqlQuery As String = GalmelioDal.DALIDENT.DB.Select.From(GalmelioDal.DALIDENT.Horario.Schema).BuildSqlStatement() & " WHERE " & util.SQLIsBetweenParam(GalmelioDal.DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermoMinima") & " AND ISNULL(" & GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) > 0 AND " & GalmelioDal.DALIDENT.Horario.Columns.AplicacaoOrigem & " IN (0, " & CInt(AppItem.Blimunda) & ")"
            ' The teacher filter is appended only for a positive pkProfessor. The pkProfessor
            ' parameter is passed on the next line in every case, but the SQL only refers to it
            ' when this clause was added.
            If pkProfessor > 0 Then sqlQuery &= " AND " & GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor"
            Dim tabHorario As DataTable = SQL.Q(BdItem.Identificacao, sqlQuery, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("pkProfessor", pkProfessor))

            ' Each dictionary is filled once from the distinct keys of the loaded rows, so the
            ' loop below looks up names in memory instead of querying per row.
            Dim AlaHashPorPk As Dictionary(Of Integer, ActividadesNaoLectiva) = UtilService.HashActividadesNaoLectiva(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva))
            Dim dispsHashPorPk As Dictionary(Of Integer, GalmelioDal.DALENSINOBASICO.Disciplina) = UtilService.HashDisciplinas(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina))
            Dim identHashPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.Professor) = UtilService.DaIdentProfs(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor))
            Dim turmasHashPorPk As Dictionary(Of Integer, GalmelioDal.DALENSINOBASICO.Turma) = UtilService.HashTurma(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma))
            ' Year names and schools are keyed from the classes already loaded, so these two lines
            ' depend on turmasHashPorPk being built on the line above.
            Dim namesAnoEscolarPorPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar((From x In turmasHashPorPk Select x.Value.Fk_Ano))
            Dim escolasPorPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento((From x In turmasHashPorPk Select x.Value.Fk_Escola))

            ' Both lookups get the same window, origin and teacher as the Horario query, so
            ' TemSumario and TemFalta cover exactly the rows being checked.
            Dim tabSumarios As New LookupSumariosNaoLetivos(dataInicio, dataTermoMinima, AppItem.Blimunda, pkProfessor)
            Dim LookupFaltas As New LookupFaltasProfessorNaoLetivas(dataInicio, dataTermoMinima, AppItem.Blimunda, pkProfessor)
            Dim eventos As New List(Of SumariosService.EventoEmFalta)

            ' Configuration is read for Fk_Escola = 1, and its limits then apply to every row
            ' whatever school the row's class belongs to.
            Dim cfg As New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
            'Para cada registos obtidos
            For Each row As DataRow In tabHorario.Rows
                Dim pkHorario As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Pk_Horario, 0)
                ' A missing Dia falls back to 1 January 1900.
                Dim dia As Date = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1))
                Dim horaInicio As String = row.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraInicio)
                Dim horaTermo As String = row.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraTermo)
                Dim turmaid As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma, 0)
                Dim disciplinaId As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina, 0)
                Dim professorID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor, 0)
                Dim actividadeID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva, 0)
                Dim profActID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva, 0)

                ' Only negative teacher ids are skipped, so a row with teacher 0 still goes
                ' through the checks.
                If professorID < 0 Then Continue For

                ' With validation on, a block is dropped when both non-teaching limits are zero,
                ' when the current time is inside its summary window, or when a matching new limit
                ' has not yet expired. What remains is blocks whose time to write a summary has
                ' run out.
                If valida_DiasMinutos_e_NovoLimite Then
                    ' Both non-teaching limits at zero skips the row entirely, so with such a
                    ' configuration and validation on, nothing is returned.
                    If cfg.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = 0 AndAlso
                       cfg.NumeroMaximoDiasParaFazerSumarioNaoLetivo = 0 Then Continue For

                    ' AddTime joins the date part with the HoraInicio/HoraTermo text to give the
                    ' exact block start and end used for limit matching.
                    Dim inicio As Date = dia.Date.AddTime(horaInicio)
                    Dim termo As Date = dia.Date.AddTime(horaTermo)

                    ' Copies are handed to the call below, so whatever it does to its arguments
                    ' cannot change dataInicio and dataTermoMinima, which later rows and the
                    ' cutoff test still use.
                    Dim tmpDataSumarioMin As Date = dataInicio
                    Dim tmpDataSumarioMax As Date = dataTermoMinima

                    Dim objHorariosService As New HorariosService
                    objHorariosService. _
                        UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(tmpDataSumarioMin,
                                                                     tmpDataSumarioMax,
                                                                     inicio,
                                                                     anolectivo,
                                                                     0,
                                                                     0,
                                                                     cfg.NumeroMaximoMinutosParaFazerSumarioNaoLetivo,
                                                                     cfg.NumeroMaximoDiasParaFazerSumarioNaoLetivo)

                    'Se a data do inicio do bloco estiver dentro da data valida para fazer sumarios...
                    If Now.IsBetween(tmpDataSumarioMin, tmpDataSumarioMax) Then
                        Continue For
                    End If

                    'Se tem um novo limite válido...
                    Dim limites As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = (New NovosLimitesParaSumarioService).GetLimitesDoProfessor(professorID, inicio, termo)
                    ' A new limit counts only if it has the same discipline, ModalidadeEnsino 0,
                    ' and the exact same start and end. For example, a 10:00 to 11:30 block
                    ' matches only a limit whose Inicio and Termo are that day at 10:00 and 11:30.
                    Dim novoLimite As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = limites.Where(Function(x) x.Fk_Disciplina = disciplinaId AndAlso x.ModalidadeEnsino = 0 AndAlso x.Inicio = inicio AndAlso x.Termo = termo).ToList

                    ' Only the first matching limit is looked at. Its deadline at or after Now
                    ' means the teacher may still write the summary, so the block is not reported.
                    If novoLimite.Any AndAlso novoLimite.First.NovoLimite >= Now Then
                        Continue For
                    End If
                End If

                Dim evento As New SumariosService.EventoEmFalta()
                Dim erro As Boolean = False

                ' TESTA SE O PROFESSOR FALTOU OU NAO
                If LookupFaltas.TemFalta(professorID, dia, horaInicio, horaTermo, turmaid, disciplinaId, actividadeID) Then
                    If (ignorarRegistosComFaltaProfessor) Then Continue For

                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                    erro = True
                End If

                If (Not erro) Then
                    ' This overload is called without the teacher id. A miss here marks the block
                    ' NaoElaborado and stops the next test, so NaoElaborado takes precedence over
                    ' NaoAssinado.
                    If (Not tabSumarios.TemSumario(dia, horaInicio, horaTermo, turmaid, actividadeID, profActID)) Then
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                        erro = True
                    End If
                    ' Reached only when the first test found a summary. It repeats the lookup with
                    ' professorID added, and a miss marks the block NaoAssinado.
                    If (Not erro AndAlso Not tabSumarios.TemSumario(professorID, dia, horaInicio, horaTermo, turmaid, actividadeID, profActID)) Then
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                        erro = True
                    End If
                End If
                ' A flagged block is kept only if it ends strictly before dataTermoMinima. For
                ' example, with a cutoff at 12:00 on day D, a block on D from 11:00 to 13:00 ends
                ' at 13:00, which is not before 12:00, so it is left out.
                If erro AndAlso dia.AddTime(horaTermo) < dataTermoMinima Then
                    ' carrega dados da turma
                    Dim turma As GalmelioDal.DALENSINOBASICO.Turma = MilaLia.Core.Extensions.Collections.Dictionaries.Try(turmasHashPorPk, turmaid, New GalmelioDal.DALENSINOBASICO.Turma())
                    Dim anoEscolar As GalmelioDal.DALIDENT.NomeAnoEscolar = MilaLia.Core.Extensions.Collections.Dictionaries.Try(namesAnoEscolarPorPk, turma.Fk_Ano, New GalmelioDal.DALIDENT.NomeAnoEscolar)
                    Dim escolasAgrupamento As GalmelioDal.DALIDENT.EscolasAgrupamento = MilaLia.Core.Extensions.Collections.Dictionaries.Try(escolasPorPk, turma.Fk_Escola, New GalmelioDal.DALIDENT.EscolasAgrupamento)
                    Dim disciplina As GalmelioDal.DALENSINOBASICO.Disciplina = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dispsHashPorPk, disciplinaId, New GalmelioDal.DALENSINOBASICO.Disciplina)
                    Dim prof As GalmelioDal.DALIDENT.Professor = MilaLia.Core.Extensions.Collections.Dictionaries.Try(identHashPk, professorID, New GalmelioDal.DALIDENT.Professor)
                    Dim actividade As GalmelioDal.DALENSINOBASICO.ActividadesNaoLectiva = MilaLia.Core.Extensions.Collections.Dictionaries.Try(AlaHashPorPk, actividadeID, New GalmelioDal.DALENSINOBASICO.ActividadesNaoLectiva)

                    Dim NomeProfessor As String = prof.Nome
                    evento.Ano = anoEscolar.NomeAbreviadoParaTurma
                    evento.AnoId = turma.Fk_Ano

                    evento.Dia = dia
                    ' The label is the activity name followed directly by the discipline's long
                    ' name in parentheses when that name is not blank. Activity "A" and discipline
                    ' "B" give "A(B)"; a blank discipline gives just "A".
                    evento.Disciplina = actividade.Actividade & (If(String.IsNullOrWhiteSpace(disciplina.NomeExtenso), "", "(" & disciplina.NomeExtenso & ")")).ToString
                    evento.DisciplinaId = disciplinaId
                    evento.Escola = escolasAgrupamento.NomeEscola
                    evento.EscolaId = turma.Fk_Escola
                    evento.HoraInicio = horaInicio
                    evento.HoraTermo = horaTermo
                    evento.Professor = NomeProfessor
                    evento.ProfessorId = professorID
                    evento.Turma = turma.Designacao
                    evento.TurmaId = turmaid
                    ' These three fields are always set to 0 for events built from activity
                    ' blocks.
                    evento.GrupoOpcaoId = 0
                    evento.Turno = 0
                    evento.TipoDisciplinaId = 0

                    eventos.Add(evento)
                End If
            Next

            ' The list is empty when no row survives the filters, and it is never Nothing.
            Return eventos
        End Function

        ''' <summary>
        ''' Same flow for blocks of origin Profissional, using the professional class, discipline
        ''' and configuration types. Unlike the other function, anolectivo comes before
        ''' ignorarRegistosComFaltaProfessor here, so positional callers must keep that order.
        ''' </summary>
        Public Shared Function Get_EventoEmFaltaActividadesNaoLectivasProfissional(dataInicio As Date, dataTermoMinima As Date, anolectivo As Integer, ignorarRegistosComFaltaProfessor As Boolean, valida_DiasMinutos_e_NovoLimite As Boolean, Optional pkProfessor As Integer = 0) As List(Of SumariosService.EventoEmFalta)
            Dim util As New UtilService
            ' Origin is bound through @App to Profissional only, so origin-0 rows, which the other
            ' function accepts, are not loaded here.
            Dim sqlQuery As String = GalmelioDal.DALIDENT.DB.Select.From(GalmelioDal.DALIDENT.Horario.Schema).BuildSqlStatement() & " WHERE " & util.SQLIsBetweenParam(GalmelioDal.DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermoMinima") & " AND ISNULL(" & GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) > 0 AND " & GalmelioDal.DALIDENT.Horario.Columns.AplicacaoOrigem & " = @App "
            If pkProfessor > 0 Then sqlQuery &= " AND " & GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor"
            Dim tabHorario As DataTable = SQL.Q(BdItem.Identificacao, sqlQuery, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("App", CInt(AppItem.Profissional)), SQL.Parameter("pkProfessor", pkProfessor))

            ' Reads professional-origin summary rows of the window with nulls coalesced to 0 or
            ' empty text. DataSumario is rendered by CONVERT style 112 as yyyymmdd text, and
            ' DisciplinaId is a constant 0.
            sqlQuery = GalmelioDal.DALENSINOBASICO.DB.Select("ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Fk_TurmaColumn.QualifiedName & ", 0) TurmaId",
                                                       "0 DisciplinaId",
                                                       "LEFT(CONVERT(VARCHAR, " & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.DataSumarioColumn.QualifiedName & ", 112), 10) Dia",
                                                       "ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.HoraInicioColumn.QualifiedName & ", '') HoraInicio",
                                                       "ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.HoraTermoColumn.QualifiedName & ", '') HoraTermo",
                                                       "ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Fk_ProfessorColumn.QualifiedName & ", 0) ProfessorId",
                                                       "ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn.QualifiedName & ", 0) ActividadeNaoLectivaId",
                                                       "ISNULL(" & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Fk_ProfessorActividadeNaoLectiva_NewColumn.QualifiedName & ", 0) ProfessorActividadeNaoLectivaId").From(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Schema).BuildSqlStatement() & " WHERE " & util.SQLIsBetweenParam(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario, "dataInicio", "dataTermoMinima") & " AND " & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem & " = @App "
            If pkProfessor > 0 Then sqlQuery &= " AND " & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Professor & " = @pkProfessor "
            Dim tabSumarios As DataTable = SQL.Q(BdItem.EnsinoBasico, sqlQuery, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("App", CInt(AppItem.Profissional)), SQL.Parameter("pkProfessor", pkProfessor))

            Dim AlaHashPorPk As Dictionary(Of Integer, ActividadesNaoLectiva) = UtilService.HashActividadesNaoLectiva(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva))
            ' Disciplines and classes come from the professional data layer. The school key is
            ' Fk_EscolaAgrupamento, both here and when the event is filled.
            Dim dispsHashPorPk As Dictionary(Of Integer, BriteRix.DAL.Disciplina) = UtilService.HashDisciplinasProfissional(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina))
            Dim identHashPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.Professor) = UtilService.DaIdentProfs(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor))
            Dim turmasHashPorPk As Dictionary(Of Integer, BriteRix.DAL.Turma) = UtilService.HashTurmaProfissional(tabHorario.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma))
            Dim namesAnoEscolarPorPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar((From x In turmasHashPorPk Select x.Value.Fk_Ano))
            Dim escolasPorPk As Dictionary(Of Integer, GalmelioDal.DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento((From x In turmasHashPorPk Select x.Value.Fk_EscolaAgrupamento))

            Dim LookupFaltas As New LookupFaltasProfessorNaoLetivas(dataInicio, dataTermoMinima, AppItem.Profissional, pkProfessor)
            ' Built with the same window, origin and teacher as the Horario query, so both lookups
            ' cover the loaded rows.
            Dim tabSumarios2 As New LookupSumariosNaoLetivos(dataInicio, dataTermoMinima, AppItem.Profissional, pkProfessor)
            Dim eventos As New List(Of SumariosService.EventoEmFalta)

            ' Professional configuration for Fk_Escola = 1. Its general summary limits, not
            ' separate non-teaching ones, drive the zero-limit skip below.
            Dim cfg As New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, 1)
            'Para cada registo obtidos 
            For Each row As DataRow In tabHorario.Rows
                Dim dia As Date = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1))
                Dim horaInicio As String = row.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraInicio)
                Dim horaTermo As String = row.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraTermo)
                Dim turmaid As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma, 0)
                Dim disciplinaId As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina, 0)
                Dim professorID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor, 0)
                Dim actividadeID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva, 0)
                Dim profActID As Integer = row.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva, 0)

                If professorID < 0 Then Continue For

                If valida_DiasMinutos_e_NovoLimite Then
                    ' Both general limits at zero skips every row while validation is on.
                    If cfg.NumeroMaximoMinutosParaFazerSumario = 0 AndAlso
                       cfg.NumeroMaximoDiasParaFazerSumario = 0 Then Continue For

                    Dim inicio As Date = dia.Date.AddTime(horaInicio)
                    Dim termo As Date = dia.Date.AddTime(horaTermo)

                    'Se a data do inicio do bloco estiver dentro da data valida para fazer sumarios...
                    If TalroZo.Profissional.SumariosService.VerificaDataValidadeSumario(dia,
                                                    dataInicio,
                                                    dataTermoMinima,
                                                    0,
                                                    0,
                                                    False,
                                                    anolectivo,
                                                    cfg).IsValid Then
                        Continue For
                    End If

                    'Se tem um novo limite válido...
                    Dim limites As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = (New NovosLimitesParaSumarioService).GetLimitesDoProfessor(professorID, inicio, termo)
                    ' Same exact-match rule as the other function: discipline, ModalidadeEnsino 0,
                    ' and identical start and end times.
                    Dim novoLimite As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = limites.Where(Function(x) x.Fk_Disciplina = disciplinaId AndAlso x.ModalidadeEnsino = 0 AndAlso x.Inicio = inicio AndAlso x.Termo = termo).ToList

                    If novoLimite.Any AndAlso novoLimite.First.NovoLimite >= Now Then
                        Continue For
                    End If
                End If

                Dim evento As New SumariosService.EventoEmFalta()
                Dim erro As Boolean = False

                ' TESTA SE O PROFESSOR FALTOU OU NAO
                If LookupFaltas.TemFalta(professorID, dia, horaInicio, horaTermo, turmaid, disciplinaId, actividadeID) Then
                    If (ignorarRegistosComFaltaProfessor) Then Continue For

                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                    erro = True
                End If

                If (Not erro) Then
                    ' The order matters here: a miss without the teacher id gives NaoElaborado,
                    ' and only a found summary leads on to the teacher-specific NaoAssinado test.
                    If (Not tabSumarios2.TemSumario(dia, horaInicio, horaTermo, turmaid, actividadeID, profActID)) Then
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                        erro = True
                    End If
                    If (Not erro AndAlso Not tabSumarios2.TemSumario(professorID, dia, horaInicio, horaTermo, turmaid, actividadeID, profActID)) Then
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                        erro = True
                    End If
                End If
                ' Same strict cutoff: the block's end must be earlier than dataTermoMinima.
                If erro AndAlso dia.AddTime(horaTermo) < dataTermoMinima Then

                    ' carrega dados da turma
                    Dim turma As BriteRix.DAL.Turma = MilaLia.Core.Extensions.Collections.Dictionaries.Try(turmasHashPorPk, turmaid, New BriteRix.DAL.Turma())
                    Dim anoEscolar As GalmelioDal.DALIDENT.NomeAnoEscolar = MilaLia.Core.Extensions.Collections.Dictionaries.Try(namesAnoEscolarPorPk, turma.Fk_Ano, New GalmelioDal.DALIDENT.NomeAnoEscolar)
                    Dim escolasAgrupamento As GalmelioDal.DALIDENT.EscolasAgrupamento = MilaLia.Core.Extensions.Collections.Dictionaries.Try(escolasPorPk, turma.Fk_EscolaAgrupamento, New GalmelioDal.DALIDENT.EscolasAgrupamento)
                    Dim disciplina As BriteRix.DAL.Disciplina = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dispsHashPorPk, disciplinaId, New BriteRix.DAL.Disciplina)
                    Dim prof As GalmelioDal.DALIDENT.Professor = MilaLia.Core.Extensions.Collections.Dictionaries.Try(identHashPk, professorID, New GalmelioDal.DALIDENT.Professor)
                    Dim actividade As GalmelioDal.DALENSINOBASICO.ActividadesNaoLectiva = MilaLia.Core.Extensions.Collections.Dictionaries.Try(AlaHashPorPk, actividadeID, New GalmelioDal.DALENSINOBASICO.ActividadesNaoLectiva)

                    Dim NomeProfessor As String = prof.Nome
                    evento.Ano = anoEscolar.NomeAbreviadoParaTurma
                    evento.AnoId = turma.Fk_Ano

                    evento.Dia = dia
                    ' IIf returns Object, hence the ToString. It evaluates both branches, which
                    ' here are plain string expressions, and the label comes out as activity name
                    ' plus "(long name)" when one exists.
                    evento.Disciplina = actividade.Actividade & IIf(String.IsNullOrWhiteSpace(disciplina.NomeExtenso), "", "(" & disciplina.NomeExtenso & ")").ToString
                    evento.DisciplinaId = disciplinaId
                    evento.Escola = escolasAgrupamento.NomeEscola
                    ' The school id comes from the class's Fk_EscolaAgrupamento, the same key used
                    ' to fetch the school name above.
                    evento.EscolaId = turma.Fk_EscolaAgrupamento
                    evento.HoraInicio = horaInicio
                    evento.HoraTermo = horaTermo
                    evento.Professor = NomeProfessor
                    evento.ProfessorId = professorID
                    evento.Turma = turma.Designacao
                    evento.TurmaId = turmaid
                    evento.GrupoOpcaoId = 0
                    evento.Turno = 0
                    evento.TipoDisciplinaId = 0

                    eventos.Add(evento)
                End If
            Next


            ' Events follow the order of the Horario rows, and an empty list is returned when
            ' nothing qualifies.
            Return eventos
        End Function

    End Class
End Namespace
