Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports System.Data.SqlClient
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.SumariosService

Namespace EnsinoBasico
''' <summary>
''' Marks lesson, support and non-teaching-activity summaries as unnumbered by management, undoes
''' that marking, and lists the timetable events of one day for this work. GetAnalasysData reads the
''' day's timetable rows, matches each row to a summary through the lookup classes, and returns
''' Evento items filtered on SemNumeracao. Those items feed MarcarEventosComNumeracao, which updates
''' or creates summaries, writes a reason row per summary and renumbers the affected support and
''' activity series. The four RemoveMarcacao methods reverse this for one summary kind each: they
''' clear both flags, delete the reason rows and renumber where that kind is renumbered. Each batch
''' in either direction adds one entry to a per-year log stored through NewModelPersistence under
''' the keys built by MarcacaoKey and DesmarcacaoKey, which DaLogMarcacoes and DaLogDesmarcacoes
''' read back.
''' </summary>
Public Class SumariosSemNumeracaoService

    ''' <summary>
    ''' Returns the reason of a lesson summary from its reason row.
    ''' </summary>
    Public Function GetIdMotivoSumarioSemNumeracao(idSumario As Integer) As Integer
        ' The row is looked up by Fk_Sumario. When no row matches, the record is new and Fk_Motivo
        ' is not a stored reason, so VerificaSumarioSemNumeracao is the way to tell the two cases
        ' apart.
        Dim motivo = New GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado(GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Sumario, idSumario)
        Return motivo.Fk_Motivo
    End Function
    ''' <summary>
    ''' True when a reason row exists for the lesson summary; the summary's own SemNumeracao flag is
    ''' not read.
    ''' </summary>
    Public Function VerificaSumarioSemNumeracao(idSumario As Integer) As Boolean
        ' Uses the same Fk_Sumario lookup as GetIdMotivoSumarioSemNumeracao. IsNew is False only
        ' when a stored reason row was loaded.
        Dim motivo = New GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado(GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Sumario, idSumario)
        Return Not motivo.IsNew
    End Function

    ''' <summary>
    ''' Marks each event's summary as unnumbered by management with the given reason. Existing
    ''' summaries are updated (text replaced only when substituirTextoSumário is set); missing ones
    ''' are created unnumbered with descricaoMotivo as text. Support and activity series are
    ''' renumbered afterwards, and one log entry is written per call.
    ''' </summary>
    Public Function MarcarEventosComNumeracao(eventos As List(Of Evento), substituirTextoSumário As Boolean, idMotivo As Integer, descricaoMotivo As String, anoLetivo As Integer, user As String, ip As String) As String
        ' countNew counts summaries created unnumbered and countCancel counts existing summaries
        ' whose numbering was removed. Both feed the log text. Events skipped with Continue For
        ' are counted in neither.
        Dim countNew, countCancel As Integer

        ' This ProfessorService instance is used only in the activity branch, to create activity
        ' summaries and renumber their series.
        Dim disciplinaService = New ProfessorService
        ' Numbering is recalculated over the window from the start of entry 1 to the end of entry
        ' 3 of the school year's periods. The list must therefore hold at least four entries.
        Dim periodos = New AnoLectivoService().DaDatasPeriodosAnoLectivo(anoLetivo, False)
        Dim dataInicioNum = periodos(1).Item1
        Dim dataTermoNum = periodos(3).Item2
        ' The marking log is one dictionary per school year, keyed by timestamp. It is Nothing
        ' until the first marking, hence the fallback on the next line.
        Dim logMarcacoes = NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(MarcacaoKey(anoLetivo))
        If logMarcacoes Is Nothing Then logMarcacoes = New Dictionary(Of DateTime, String)
        ' Holds one text line per professional-app support event that had no matching lesson slot.
        ' It is the only source of the returned message. Activity events skipped for lack of a
        ' link add nothing here.
        Dim listaErrosCriacaoApoios = New List(Of String)
        ' IsApoio, IsAtividade and IsDisciplina are tested in three separate If blocks, not an
        ' ElseIf chain, so an event with more than one flag set would go through each matching
        ' block. Events built by GetAnalasysData carry only one.
        For Each item In eventos
            ' Support events are split by originating app, because each app keeps its support
            ' summaries, reason rows and numbering service in its own DAL.
            If item.IsApoio Then
                ' Regular-app support: the summaries and reason rows live in the DALENSINOBASICO
                ' tables, and ProfessorServiceNovoLayout handles creation and renumbering.
                If item.App = AppItem.Galmelio Then
                    Dim serviceApoio = New ProfessorServiceNovoLayout
                    ' A positive SumarioId means GetAnalasysData matched an existing summary and
                    ' the branch only changes it. A SumarioId of 0 means none was matched and a
                    ' new unnumbered summary is created.
                    If item.SumarioId > 0 Then
                        Dim sumario = New GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual(item.SumarioId)
                        If substituirTextoSumário Then sumario.DescricaoSumario = descricaoMotivo
                        ' The number is cleared together with the flags. The renumbering call at
                        ' the end of this branch then recomputes the numbers of the rest of the
                        ' series.
                        sumario.NumeroSumario = 0
                        sumario.SemNumeracao = True
                        ' Both flags are set here, and all four RemoveMarcacao methods reset both
                        ' together.
                        sumario.NumeracaoCanceladaPelaGestao = True
                        ' The summary is saved before its reason row, so the reason row refers to
                        ' a summary that is already stored.
                        sumario.Save(user)
                        ' Loading by Fk_Sumario returns the existing reason row or a new one, so
                        ' Save updates or inserts. This keeps at most one reason row per summary
                        ' written here.
                        Dim motivo = New GalmelioDal.DALENSINOBASICO.SumarioApoioIndividualMotivoNaoNumerado(GalmelioDal.DALENSINOBASICO.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, item.SumarioId)
                        motivo.Fk_Motivo = idMotivo
                        ' Required when the row is new, since the loaded record then has no
                        ' Fk_Sumario.
                        motivo.Fk_Sumario = item.SumarioId
                        motivo.Save(user)
                        ' Counted only after both saves. An exception in either save propagates
                        ' out of the loop, so the log entry after the loop is not written for that
                        ' call.
                        countCancel += 1
                    Else
                        ' The new summary's text is descricaoMotivo whatever
                        ' substituirTextoSumário says, and the teacher id is passed in two
                        ' positions. The date is passed both as a Date and as zero-padded text.
                        Dim dtoSumarioApoio = New DtoSumarioApoioIndividual(0, item.ProfessorId, item.Dia, item.Dia.To_ddmmyyyy_ZeroPadded(), 0, descricaoMotivo, Now, item.GrupoApoio, item.ProfessorId, item.DisciplinaId, item.HoraInicio, item.HoraTermo, item.Disciplina)
                        dtoSumarioApoio.sumarioSemNumeracao = True
                        ' idMotivo and the final True go to GravaSumarioAulaApoioIndividuais.
                        ' Unlike the update branch, no reason row is written in this method for
                        ' the created summary.
                        serviceApoio.GravaSumarioAulaApoioIndividuais(dtoSumarioApoio, user, ip, idMotivo, True)
                        countNew += 1
                    End If
                    ' Runs for both existing and created summaries, so the remaining numbered
                    ' summaries of this teacher, discipline and group close the gap.
                    serviceApoio.GravaNumeracaoSumariosApoioindividual(item.ProfessorId, item.DisciplinaId, item.GrupoApoio, dataInicioNum, dataTermoNum)
                ElseIf item.App = AppItem.Galmelio360 Then
                    ' Professional-app support uses ApoiosService and its own DAL, whose tables
                    ' the RemoveMarcacaoDeSumarioSemNumeracaoApoioProfissional method later
                    ' targets through BdItem.Profissional.
                    Dim apoiosService = New BriteRix.DAL.ApoiosService
                    ' Same split as the regular-app branch. A positive id means an existing
                    ' summary is updated, and 0 means one is created.
                    If item.SumarioId > 0 Then
                        Dim sumario = New BriteRix.DAL.SumarioApoioIndividual(item.SumarioId)
                        If substituirTextoSumário Then sumario.DescricaoSumario = descricaoMotivo
                        sumario.NumeroSumario = 0
                        sumario.SemNumeracao = True
                        sumario.NumeracaoCanceladaPelaGestao = True
                        sumario.Save(user)
                        ' Same update-or-insert pattern as the regular-app branch, applied to the
                        ' professional reason table. Fk_Sumario is set again below for the case
                        ' where the record is new.
                        Dim motivo = New BriteRix.DAL.SumarioApoioIndividualMotivoNaoNumerado(BriteRix.DAL.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, item.SumarioId)
                        motivo.Fk_Motivo = idMotivo
                        motivo.Fk_Sumario = item.SumarioId
                        motivo.Save(user)
                        countCancel += 1
                    Else
                        ' Maps "HoraInicio#HoraTermo" to a lesson-time id, for example
                        ' "08:30#09:20" to its Pk_AnoLectivoTempoLectivo. Only rows of the active
                        ' professional year with Fk_TurmaSeAplicavel = 0 are used. Rows with a
                        ' blank start time are skipped, and when two rows share start and end the
                        ' later row wins.
                        Dim hashTimesLessonIds = New Dictionary(Of String, Integer)
                        ' Without the professional subsystem the dictionary stays empty. Every
                        ' lookup below then returns 0, and each such event goes to the error list
                        ' instead of getting a summary.
                        If SubSistema.TemProfissional(False) Then
                            ' The argument 1 is passed to DaPKAnoLectivoActivo. The slots are
                            ' therefore taken from that active year, not from the anoLetivo
                            ' parameter.
                            Dim idAnoLectivoProfissional = New BriteRix.DAL.AnoLectivoService().DaPKAnoLectivoActivo(1)
                            Dim dtLessons = BriteRix.DAL.DB.Select(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo, BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo).From(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Schema).Where(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Fk_AnoLectivo).IsEqualTo(idAnoLectivoProfissional).And(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Fk_TurmaSeAplicavel).IsEqualTo(0).ExecuteDataSet.Tables(0)
                            For Each dr As DataRow In dtLessons.Rows
                                Dim horainicio = dr.Try("HoraInicio")
                                If String.IsNullOrWhiteSpace(horainicio) Then
                                Else
                                    ' Keys are compared as text, so the event's HoraInicio and
                                    ' HoraTermo must be written exactly as the slot's stored times
                                    ' for a match.
                                    hashTimesLessonIds(horainicio & "#" & dr.Try("HoraTermo")) = dr.Try("Pk_AnoLectivoTempoLectivo", 0)
                                End If
                            Next
                        End If
                        ' Try falls back to 0 when the key built from the event's times is
                        ' missing, and that 0 is the signal for the error branch.
                        Dim idTempoLectivo = hashTimesLessonIds.Try((item.HoraInicio & "#" & item.HoraTermo), 0)
                        If idTempoLectivo = 0 Then
                            ' Records the teacher name, the zero-padded day and both times, one
                            ' line per event. Continue For also skips the activity and discipline
                            ' blocks for this event.
                            listaErrosCriacaoApoios.Add(String.Format("» {0} dia {1} das {2} às {3}", item.Professor, item.Dia.To_ddmmyyyy_ZeroPadded(), item.HoraInicio, item.HoraTermo))
                            Continue For
                        End If

                        ' The DTO receives the slot id found above, descricaoMotivo as text, an
                        ' empty absence list, two False flags and the event's times.
                        Dim dtoSumarioApoioIndividual = New BriteRix.DALDTOs.DTOSumarioApoioIndividual(0, item.Dia, item.Dia.To_ddmmyyyy_ZeroPadded(), idTempoLectivo, 0, descricaoMotivo, Now, item.GrupoApoio, item.ProfessorId, item.DisciplinaId, New List(Of BriteRix.DALDTOs.DTOSumarioFaltaApoio), False, False, item.HoraInicio, item.HoraTermo)
                        dtoSumarioApoioIndividual.SemNumeracao = True
                        ' Unlike the regular-app call, no ip argument is passed here. idMotivo and
                        ' True are handed over as in the regular call.
                        apoiosService.GravaSumarioAulaApoioIndividuais(dtoSumarioApoioIndividual, user, idMotivo, True)
                        countNew += 1
                    End If
                    ' Runs for updated and created summaries alike. Events that went to the error
                    ' list never reach this call, because they left the iteration earlier.
                    apoiosService.GravaNumeracaoSumariosApoioindividual(item.ProfessorId, item.DisciplinaId, item.GrupoApoio, dataInicioNum, dataTermoNum)
                End If
            End If

            ' Activity events resolve their teacher-activity link first, because both the creation
            ' call and the renumbering call below need it.
            If item.IsAtividade Then
                ' When the event already carries a positive IdAtividadeProfessor from
                ' GetAnalasysData, no database lookup is made.
                Dim idAtividadeProfessor = GetIdAtividadeProfessor(item.IdAtividadeProfessor, item.ProfessorId, anoLetivo, item.IdAtividade, item.TurmaId, item.App)
                ' With no teacher-activity link the item is skipped without any entry in the
                ' returned error list.
                If idAtividadeProfessor = 0 Then Continue For

                ' A positive SumarioId updates the existing activity summary, and 0 creates a new
                ' one through ProfessorService.
                If item.SumarioId > 0 Then
                    Dim sumario = New GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva(item.SumarioId)
                    If substituirTextoSumário Then sumario.DescricaoSumario = descricaoMotivo
                    ' Unlike support summaries, NumeroSumario is not cleared here. Only the flags
                    ' and, optionally, the text change before the series is renumbered below.
                    sumario.SemNumeracao = True
                    sumario.NumeracaoCanceladaPelaGestao = True
                    sumario.Save(user)

                    ' Update-or-insert of the activity reason row, the same pattern as for support
                    ' summaries but in the activity reason table.
                    Dim motivo = New GalmelioDal.DALENSINOBASICO.SumarioActNaoLetivaMotivoNaoNumerado(GalmelioDal.DALENSINOBASICO.SumarioActNaoLetivaMotivoNaoNumerado.Columns.Fk_Sumario, item.SumarioId)
                    motivo.Fk_Motivo = idMotivo
                    motivo.Fk_Sumario = item.SumarioId
                    motivo.Save(user)

                    countCancel += 1
                Else
                    ' Creates the activity summary with descricaoMotivo as text and the event's
                    ' day and times. It passes empty collections, the resolved link id, item.App
                    ' and idMotivo, followed by three True flags.
                    disciplinaService.GravaSumarioActividadeNaoLectiva(0, item.Dia, descricaoMotivo, item.HoraInicio, item.HoraTermo, user, ip, item.IdAtividade, item.ProfessorId, item.TurmaId, New Dictionary(Of Integer, List(Of Integer)), True, New List(Of Integer), idAtividadeProfessor, item.App, idMotivo, True, True)
                    countNew += 1
                End If

                ' Renumbers the series identified by activity, teacher, class and link over the
                ' same window used for support summaries. This runs whether the summary was
                ' updated or created.
                disciplinaService.GravaNumeracaoSumariosActividadesNaoLectivas(dataInicioNum, dataTermoNum, user, ip, item.IdAtividade, item.ProfessorId, item.TurmaId, idAtividadeProfessor)
            End If

            ' Lesson summaries are only flagged and signed in this block. No renumbering call
            ' follows, unlike the support and activity blocks.
            If item.IsDisciplina Then
                If item.SumarioId > 0 Then
                    ' A lesson summary is loaded by its id, and the same flag and optional-text
                    ' pattern as the other kinds is applied.
                    Dim sumario = New GalmelioDal.DALENSINOBASICO.ProfessorSumario(item.SumarioId)
                    If substituirTextoSumário Then sumario.DescricaoSumario = descricaoMotivo
                    sumario.SemNumeracao = True
                    sumario.NumeracaoCanceladaPelaGestao = True
                    sumario.Save(user)

                    ' This is the table that GetIdMotivoSumarioSemNumeracao and
                    ' VerificaSumarioSemNumeracao read, and that
                    ' RemoveMarcacaoDeSumarioSemNumeracao clears.
                    Dim motivo = New GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado(GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Sumario, item.SumarioId)
                    motivo.Fk_Motivo = idMotivo
                    motivo.Fk_Sumario = item.SumarioId
                    motivo.Save(user)
                    ' Ensures the teacher is among the signers of the summary after it is marked.
                    Me.SaveAssinaturasSumario(item.SumarioId, item.ProfessorId, user, ip)
                    countCancel += 1
                Else
                    ' Only the first offer id is used, both in the search below and when creating
                    ' the summary. FirstOrDefault gives 0 when the list is empty.
                    Dim idsOfertas = New TurmaService().DaListaOfertaTurnoDisciplinaTurmaTurno(item.TurmaId, item.DisciplinaId, item.Turno, item.GrupoOpcaoId)

                    Dim disciplinaServiceNovoLayout = New ProfessorServiceNovoLayout
                    Dim service = New TalroZo.GLOBAL_.UtilService
                    ' The statement looks for a stored lesson summary with the same day, class,
                    ' start, end and discipline, whose offer is 0 or the event's first offer.
                    ' ISNULL maps null columns to 0, so a class or offer of 0 also matches rows
                    ' where that column is null. Values travel as parameters, and the day is
                    ' compared through SQLDateEqual.
                    Dim dt = Q(MilaLia.Core.Shared.BdItem.Novo, GalmelioDal.DALENSINOBASICO.DB.Select("ISNULL(" + GalmelioDal.DALENSINOBASICO.ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName + ", 0) SumarioId", GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario).From(GalmelioDal.DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement() + " WHERE " + service.SQLDateEqual(GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, "@DataInicio") + " AND ISNULL(" & GalmelioDal.DALENSINOBASICO.ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0) = @TurmaId " +
                                                " AND ISNULL(" & GalmelioDal.DALENSINOBASICO.ProfessorSumario.HoraInicioColumn.QualifiedName & ", 0) = @HoraInicio " +
                                                " AND ISNULL(" & GalmelioDal.DALENSINOBASICO.ProfessorSumario.HoraTermoColumn.QualifiedName & ", 0) = @HoraTermo " +
                                                " AND ISNULL(" & GalmelioDal.DALENSINOBASICO.ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName + ", 0) IN (0, @OfertaTurnoId) " +
                                                " AND ISNULL(" & GalmelioDal.DALENSINOBASICO.ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & ", 0) = @DisciplinaId ",
                                                Parameter("DataInicio", item.DataInicio.Date), {Parameter("TurmaId", item.TurmaId), Parameter("HoraInicio", item.HoraInicio), Parameter("HoraTermo", item.HoraTermo), Parameter("DisciplinaId", item.DisciplinaId), Parameter("OfertaTurnoId", idsOfertas.FirstOrDefault)})
                    ' A summary found here existed even though GetAnalasysData matched none. It is
                    ' only signed: its flags are not changed, no reason row is written and nothing
                    ' is counted.
                    If dt.Rows.Count > 0 Then
                        ' When several summaries match, only the first row's id is used.
                        Dim idSumario = dt.Rows(0).Try("SumarioId", 0)
                        Me.SaveAssinaturasSumario(idSumario, item.ProfessorId, user, ip)
                    Else
                        ' Built with the unnumbered and management flags, descricaoMotivo as text
                        ' and the first offer id. The initializer sets DataSumario, the times, the
                        ' text and the flags again after the positional arguments.
                        Dim sumario = New TalroZo.DALDTOs.DTOSumarios(0, item.ProfessorId, item.DataInicio.Date, item.TurmaId, item.DisciplinaId, descricaoMotivo, Now, idsOfertas.FirstOrDefault, True, 0, 0, 0, False, "", "", "", item.Turno, 0, 0, 0, 0.0, 0, 0) With {
                            .DataSumario = item.DataInicio.Date,
                            .HoraInicio = item.HoraInicio,
                            .HoraTermo = item.HoraTermo,
                            .SumarioAulasConjuntas = "",
                            .DescricaoSumario = descricaoMotivo,
                            .FK_MatrizModuloVocacional = 0,
                            .sumarioSemNumeracaoPelaGestao = True,
                            .sumarioSemNumeracao = True
                            }

                        Dim idsSumarios = New List(Of Integer)
                        ' The new id must be stored before signing, because the signatures are
                        ' saved against it.
                        sumario.PK_ProfessorSumario = disciplinaServiceNovoLayout.GravaSumarioProfessor(sumario, user, ip, idMotivo, Nothing)
                        idsSumarios.Add(sumario.PK_ProfessorSumario)
                        ' Only the event's teacher signs a created summary. SaveAssinaturasSumario
                        ' is not needed here, because a new summary has no earlier signers to
                        ' keep.
                        Dim idsProfessores = {item.ProfessorId}.ToList
                        disciplinaServiceNovoLayout.GravaAssinaturasProfsDosSumarios(idsSumarios, idsProfessores, user, ip)
                        ' countNew covers created lesson summaries. The case where an existing
                        ' summary was found above is not counted.
                        countNew += 1
                    End If
                End If
            End If
        Next
        ' The log line uses the date of the first event for the whole batch, so all events are
        ' expected to share one day. It also reads eventos.FirstOrDefault.DataInicio, which
        ' requires at least one event. An entry with the same Now timestamp replaces the earlier
        ' one.
        logMarcacoes(Now) = "Em " & Now.ToShortDateString() & ", " & user & " removeu a numeração a " & countCancel & " sumário(s) elaborado(s) e criou " & countNew & " novo(s) não numerado(s) para o dia " & eventos.FirstOrDefault.DataInicio.Date.To_ddmmyyyy_ZeroPadded
        ' The whole dictionary, old entries included, is written back under the same year key that
        ' it was read from.
        NewModelPersistence.SerializeModel(logMarcacoes, MarcacaoKey(anoLetivo))
        ' An empty string means every event was handled. Otherwise the text lists each support
        ' event that had no matching lesson slot.
        If listaErrosCriacaoApoios.Any = False Then
            Return ""
        Else
            ' Two newlines separate the heading from the list, and each listed line starts with
            ' the » mark set when the error was recorded.
            Return String.Format("Não foi possível criar sumários sem numeração para os seguintes eventos: {0}{1}{2}", Environment.NewLine, Environment.NewLine, String.Join(Environment.NewLine, listaErrosCriacaoApoios))
        End If
    End Function
    ''' <summary>
    ''' Merges the teacher with the summary's current signers without duplicating the teacher, then
    ''' saves the full signer list.
    ''' </summary>
    Private Shared Sub SaveAssinaturasSumario(idSumario As Integer, idProfessor As Integer, user As String, ip As String)
        ' A fresh service instance is created on each call. The method is Shared, although
        ' MarcarEventosComNumeracao calls it through Me.
        Dim disciplinaServiceNovoLayout = New ProfessorServiceNovoLayout
        Dim listaAssinaturas = disciplinaServiceNovoLayout.DaListaAssinaturasDoSumario(idSumario)
        ' Current signers are kept, so calling this again for the same teacher saves the same
        ' list. For example, signers {4, 9} plus teacher 9 stays {4, 9}, while teacher 7 gives {4,
        ' 9, 7}.
        Dim listaProfessoresAssinaturas = listaAssinaturas.Select(Function(x) x.Fk_Professor).ToList
        If listaProfessoresAssinaturas.Contains(idProfessor) = False Then listaProfessoresAssinaturas.Add(idProfessor)
        ' The merged list is saved for the single summary id wrapped in a one-item list.
        disciplinaServiceNovoLayout.GravaAssinaturasProfsDosSumarios({idSumario}.ToList, listaProfessoresAssinaturas, user, ip)
    End Sub

    ''' <summary>
    ''' A positive idProfessorAtividade is returned as is. Otherwise the link is looked up in the
    ''' database.
    ''' </summary>
    Private Function GetIdAtividadeProfessor(idProfessorAtividade As Integer, idProfessor As Integer, anoLetivo As Integer, idAtividade As Integer, idTurma As Integer, app As Integer) As Integer
        ' Starts at 0, which is also the result when neither lookup finds a link.
        Dim idActividadeProfessor = 0
        If idProfessorAtividade > 0 Then Return idProfessorAtividade
        ' First lookup matches activity, teacher, class, school year and the originating app.
        If idActividadeProfessor = 0 Then idActividadeProfessor = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva).From(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema).Where(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(idAtividade).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(idProfessor).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(idTurma).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AplicacaoOrigem).IsEqualTo(app).ExecuteScalar(Of Integer)
        ' Only for activities without a class, a second lookup drops the app filter. The result
        ' may then belong to a link created from another app.
        If idActividadeProfessor = 0 AndAlso idTurma = 0 Then
            idActividadeProfessor = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva).From(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema).Where(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(idAtividade).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(idProfessor).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(idTurma).And(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteScalar(Of Integer)
        End If
        ' A result of 0 makes MarcarEventosComNumeracao skip the activity event without reporting
        ' it.
        Return idActividadeProfessor
    End Function

    ''' <summary>
    ''' Clears both flags and deletes the reason rows for the given lesson summaries. An empty list
    ''' returns before anything is written or logged. The log date comes from the first id, so the
    ''' ids are expected to share one day.
    ''' </summary>
    Public Sub RemoveMarcacaoDeSumarioSemNumeracao(lIdSumarios As List(Of Integer), anoLetivo As Integer, user As String, ip As String)
        If lIdSumarios.Any = False Then Return
        ' Loaded only for its DataSumario, which goes into the log text. It is read before the
        ' update, and the update does not touch the date.
        Dim sumario = New GalmelioDal.DALENSINOBASICO.ProfessorSumario(lIdSumarios.First)
        ' All four RemoveMarcacao methods share this one unmarking log per school year, whatever
        ' the summary kind.
        Dim logDesmarcacoes = NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(DesmarcacaoKey(anoLetivo))
        If logDesmarcacoes Is Nothing Then logDesmarcacoes = New Dictionary(Of DateTime, String)
        ' lIdSumarios holds integers, so the CSV produces a plain numeric IN list.
        X(MilaLia.Core.Shared.BdItem.Novo, "update " + GalmelioDal.DALENSINOBASICO.Tables.ProfessorSumario + " set " + GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao + " = 0, " & GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.NumeracaoCanceladaPelaGestao + " = 0 where " + GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        ' With the reason rows gone, VerificaSumarioSemNumeracao returns False for these
        ' summaries. GetAnalasysData then finds no reason for them.
        X(MilaLia.Core.Shared.BdItem.Novo, "delete from P_SumarioMotivoNaoNumerado where " + GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Sumario + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        ' Unlike the support and activity variants, lesson summaries are not renumbered here. Only
        ' the flags and reason rows are reset before logging.
        logDesmarcacoes(Now) = "Em " & Now.ToShortDateString() & ", " & user & " renumerou " & lIdSumarios.Count & " sumário(s) sem numeração para o dia " & sumario.DataSumario.To_ddmmyyyy_ZeroPadded
        NewModelPersistence.SerializeModel(logDesmarcacoes, DesmarcacaoKey(anoLetivo))
    End Sub
    ''' <summary>
    ''' Reverses the marking of regular-app support summaries. It clears both flags, deletes their
    ''' reason rows, then renumbers each affected teacher, discipline and group series over the
    ''' window that MarcarEventosComNumeracao uses, and writes one unmarking log entry.
    ''' </summary>
    Public Sub RemoveMarcacaoDeSumarioSemNumeracaoApoio(lIdSumarios As List(Of Integer), anoLetivo As Integer, user As String, ip As String)
        If lIdSumarios.Any = False Then Return
        Dim serviceApoio = New ProfessorServiceNovoLayout
        ' Same window as the marking method: from the start of period entry 1 to the end of entry
        ' 3. The period list must therefore hold at least four entries.
        Dim periodos = New AnoLectivoService().DaDatasPeriodosAnoLectivo(anoLetivo, False)
        Dim dataInicioNum = periodos(1).Item1
        Dim dataTermoNum = periodos(3).Item2
        ' Only the first id's summary is loaded, and only for the day written into the log.
        Dim sumario = New GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual(lIdSumarios.First)
        Dim logDesmarcacoes = NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(DesmarcacaoKey(anoLetivo))
        If logDesmarcacoes Is Nothing Then logDesmarcacoes = New Dictionary(Of DateTime, String)
        ' The ids are integers joined by ToCsv into the IN list. The flags are reset before the
        ' distinct series are read below.
        X(MilaLia.Core.Shared.BdItem.Novo, "update " + GalmelioDal.DALENSINOBASICO.Tables.SumarioApoioIndividual + " set " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.SemNumeracao + " = 0, " & GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.NumeracaoCanceladaPelaGestao + " = 0 where " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        X(MilaLia.Core.Shared.BdItem.Novo, "delete from P_SumarioApoioIndividualMotivoNaoNumerado where " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)

        ' Reads the distinct teacher, discipline and group triples among the restored summaries.
        ' For example, three ids of one teacher, discipline and group give one row and so one
        ' renumbering call.
        Dim dtDisc = Q(MilaLia.Core.Shared.BdItem.Novo, "select distinct " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor + ", " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina + ", " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo + " from " + GalmelioDal.DALENSINOBASICO.Tables.SumarioApoioIndividual + " where " + GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        For Each dr As DataRow In dtDisc.Rows
            ' Row values are read through the DAL column constants, the same ones used to build
            ' the select list above.
            serviceApoio.GravaNumeracaoSumariosApoioindividual(dr.Try(GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor, 0), dr.Try(GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina, 0), dr.Try(GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo), dataInicioNum, dataTermoNum)
        Next

        logDesmarcacoes(Now) = "Em " & Now.ToShortDateString() & ", " & user & " renumerou " & lIdSumarios.Count & " sumário(s) sem numeração para o dia " & sumario.DataSumario.To_ddmmyyyy_ZeroPadded
        NewModelPersistence.SerializeModel(logDesmarcacoes, DesmarcacaoKey(anoLetivo))
    End Sub
    ''' <summary>
    ''' Professional-app counterpart of RemoveMarcacaoDeSumarioSemNumeracaoApoio. The ids must
    ''' belong to the professional support table, because every statement here runs against
    ''' BdItem.Profissional and the renumbering uses ApoiosService.
    ''' </summary>
    Public Sub RemoveMarcacaoDeSumarioSemNumeracaoApoioProfissional(lIdSumarios As List(Of Integer), anoLetivo As Integer, user As String, ip As String)
        If lIdSumarios.Any = False Then Return
        Dim serviceApoio = New BriteRix.DAL.ApoiosService
        Dim periodos = New AnoLectivoService().DaDatasPeriodosAnoLectivo(anoLetivo, False)
        Dim dataInicioNum = periodos(1).Item1
        Dim dataTermoNum = periodos(3).Item2
        ' Loaded from the professional DAL for the log date, so the first id must exist in that
        ' table.
        Dim sumario = New BriteRix.DAL.SumarioApoioIndividual(lIdSumarios.First)
        Dim logDesmarcacoes = NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(DesmarcacaoKey(anoLetivo))
        If logDesmarcacoes Is Nothing Then logDesmarcacoes = New Dictionary(Of DateTime, String)
        ' Runs against BdItem.Profissional. The ids are joined with ToCsv exactly as in the
        ' regular variant.
        X(MilaLia.Core.Shared.BdItem.Profissional, "update " + BriteRix.DAL.Tables.SumarioApoioIndividual + " set " + BriteRix.DAL.SumarioApoioIndividual.Columns.SemNumeracao + " = 0, " & BriteRix.DAL.SumarioApoioIndividual.Columns.NumeracaoCanceladaPelaGestao + " = 0 where " + BriteRix.DAL.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        X(MilaLia.Core.Shared.BdItem.Profissional, "delete from A_SumarioApoioIndividualMotivoNaoNumerado where " + BriteRix.DAL.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        ' Each distinct teacher, discipline and group among the restored summaries is renumbered
        ' once. This runs after the flags are cleared, so the restored summaries receive numbers.
        Dim dtDisc = Q(MilaLia.Core.Shared.BdItem.Profissional, "select distinct FK_Professor, FK_Disciplina, Grupo from A_SumarioApoioIndividual where PK_SumarioApoioIndividual in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        For Each dr As DataRow In dtDisc.Rows
            ' The literal column names in the select above are read back here through the
            ' professional DAL column constants.
            serviceApoio.GravaNumeracaoSumariosApoioindividual(dr.Try(BriteRix.DAL.SumarioApoioIndividual.Columns.Fk_Professor, 0), dr.Try(BriteRix.DAL.SumarioApoioIndividual.Columns.Fk_Disciplina, 0), dr.Try(BriteRix.DAL.SumarioApoioIndividual.Columns.Grupo), dataInicioNum, dataTermoNum)
        Next
        logDesmarcacoes(Now) = "Em " & Now.ToShortDateString() & ", " & user & " renumerou " & lIdSumarios.Count & " sumário(s) sem numeração para o dia " & sumario.DataSumario.To_ddmmyyyy_ZeroPadded
        NewModelPersistence.SerializeModel(logDesmarcacoes, DesmarcacaoKey(anoLetivo))
    End Sub
    ''' <summary>
    ''' Reverses the marking of activity summaries. It clears both flags, deletes the activity
    ''' reason rows, renumbers each affected activity series with ProfessorService over the
    ''' school-year window, and logs one entry.
    ''' </summary>
    Public Sub RemoveMarcacaoDeSumarioSemNumeracaoAtividades(lIdSumarios As List(Of Integer), anoLetivo As Integer, user As String, ip As String)
        If lIdSumarios.Any = False Then Return
        Dim serviceProfessor = New ProfessorService
        Dim periodos = New AnoLectivoService().DaDatasPeriodosAnoLectivo(anoLetivo, False)
        Dim dataInicioNum = periodos(1).Item1
        Dim dataTermoNum = periodos(3).Item2
        ' Loaded from the activity summary table only to put its day into the log text.
        Dim sumario = New GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva(lIdSumarios.First)
        Dim logDesmarcacoes = NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(DesmarcacaoKey(anoLetivo))
        If logDesmarcacoes Is Nothing Then logDesmarcacoes = New Dictionary(Of DateTime, String)
        ' Flags are reset before the distinct series are read, so the renumbering below sees these
        ' summaries as numbered again.
        X(MilaLia.Core.Shared.BdItem.Novo, "update " + GalmelioDal.DALENSINOBASICO.Tables.SumariosActividadesNaoLectiva + " set " + GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.SemNumeracao + " = 0, " & GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.NumeracaoCanceladaPelaGestao + " = 0 where " + GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        X(MilaLia.Core.Shared.BdItem.Novo, "delete from P_SumarioActNaoLetivaMotivoNaoNumerado where " + GalmelioDal.DALENSINOBASICO.SumarioActNaoLetivaMotivoNaoNumerado.Columns.Fk_Sumario + " in (" + lIdSumarios.ToCsv + ")", EmptyParam)

        ' Same as for support summaries: one renumbering per distinct activity, teacher, class and
        ' link.
        Dim dtAtiv = Q(MilaLia.Core.Shared.BdItem.Novo, "select distinct FK_ActividadeNaoLectiva, FK_Professor, FK_Turma, FK_ProfessorActividadeNaoLectiva_New from P_SumariosActividadesNaoLectivas where PK_SumarioActividadeNaoLectiva in (" + lIdSumarios.ToCsv + ")", EmptyParam)
        For Each dr As DataRow In dtAtiv.Rows
            ' The link id read from FK_ProfessorActividadeNaoLectiva_New goes last, the same
            ' position where MarcarEventosComNumeracao passes the resolved idAtividadeProfessor.
            serviceProfessor.GravaNumeracaoSumariosActividadesNaoLectivas(dataInicioNum, dataTermoNum, user, ip, dr.Try(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva, 0), dr.Try(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Professor, 0), dr.Try(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Turma, 0), dr.Try(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New, 0))
        Next

        logDesmarcacoes(Now) = "Em " & Now.ToShortDateString() & ", " & user & " renumerou " & lIdSumarios.Count & " sumário(s) sem numeração para o dia " & sumario.DataSumario.To_ddmmyyyy_ZeroPadded
        NewModelPersistence.SerializeModel(logDesmarcacoes, DesmarcacaoKey(anoLetivo))
    End Sub

    ''' <summary>
    ''' One log per school year, for example 2023 gives "MARCACAO_SUMARIOS_NAO_NUMERADOS_2023".
    ''' </summary>
    Private Shared Function MarcacaoKey(anoLetivo As Integer) As String
        Return "MARCACAO_SUMARIOS_NAO_NUMERADOS_" & anoLetivo
    End Function
    ''' <summary>
    ''' A separate key keeps the marking and unmarking logs apart. For example, 2023 gives
    ''' "DESMARCACAO_SUMARIOS_NAO_NUMERADOS_2023".
    ''' </summary>
    Private Shared Function DesmarcacaoKey(anoLetivo As Integer) As String
        Return "DESMARCACAO_SUMARIOS_NAO_NUMERADOS_" & anoLetivo
    End Function
    ''' <summary>
    ''' Returns Nothing when no marking was ever logged for that year; the same applies to
    ''' DaLogDesmarcacoes.
    ''' </summary>
    Public Function DaLogMarcacoes(anoLetivo As Integer) As Dictionary(Of DateTime, String)
        Return NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(MarcacaoKey(anoLetivo))
    End Function
    ''' <summary>
    ''' Reads the log that the RemoveMarcacao methods write, keyed by the time of each batch.
    ''' </summary>
    Public Function DaLogDesmarcacoes(anoLetivo As Integer) As Dictionary(Of DateTime, String)
        Return NewModelPersistence.DeSerializeModel(Of Dictionary(Of DateTime, String))(DesmarcacaoKey(anoLetivo))
    End Function

    ''' <summary>
    ''' Lists the timetable events of one date whose SemNumeracao equals semNumeracao. The lookups
    ''' cover the half-open day [data, data + 1 day).
    ''' </summary>
    Public Function GetAnalasysData(data As DateTime, anoLetivo As Integer, semNumeracao As Boolean, incluirApoio As Boolean, incluirAtividades As Boolean) As List(Of Evento)
        ' This UtilService instance is used only to build the date comparison for the timetable
        ' query.
        Dim service = New TalroZo.GLOBAL_.UtilService
        Dim isTemProfissional = SubSistema.TemProfissional(False)
        ' The statement selects every timetable column for rows whose Dia equals the date, with no
        ' app filter. The rows in dt are then split by app in memory.
        Dim dt = Q(MilaLia.Core.Shared.BdItem.Ident, GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.Horario.Schema).BuildSqlStatement() + " WHERE " + service.SQLDateEqual(GalmelioDal.DALIDENT.Horario.Columns.Dia, "@data"), Milalia.Core.SQL.Parameter(Of Date)("data", data.Date))
        ' Keeps only the regular-app rows. These drive the lesson-summary lookup and the regular
        ' class and discipline hashes.
        Dim dtEnsinoBasico = dt.SelectToDT(GalmelioDal.DALIDENT.Horario.Columns.AplicacaoOrigem & " = " & AppItem.Galmelio)
        ' All three absence lookups receive the regular app value. This includes the support
        ' lookup, which is also consulted for professional support rows.
        Dim lookupAulaLecionada = New TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupFaltasProfessor(data.Date, data.Date.AddDays(1), AppItem.Galmelio, 0)
        Dim lookupActividade = New TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupFaltasProfessorNaoLetivas(data.Date, data.Date.AddDays(1), AppItem.Galmelio, 0)
        Dim lookupApoio = New TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupFaltasProfessorApoios(data.Date, data.Date.AddDays(1), AppItem.Galmelio, 0)
        Dim listaIdsTurmas = dtEnsinoBasico.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma)
        Dim listaIdsDiciplinas = dtEnsinoBasico.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina)
        ' The lesson-summary lookup is limited to the classes and disciplines of regular-app rows.
        Dim lookupSumarios = TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumarios.InitRegular(data.Date, data.Date.AddDays(1), listaIdsTurmas, listaIdsDiciplinas)
        Dim lookupAktividade As TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosNaoLetivos = Nothing
        ' Without incluirAtividades, lookupAktividade stays Nothing and the activity branch below
        ' is never entered, so it is not dereferenced.
        If incluirAtividades Then lookupAktividade = New TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosNaoLetivos(data.Date, data.Date.AddDays(1), AppItem.Galmelio, 0)
        Dim lookupApoios As TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosApoios = Nothing
        Dim lookupApoiosProfissionais As TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosApoios = Nothing
        ' Support lookups are only built when incluirApoio is set. The professional one also
        ' requires the professional subsystem.
        If incluirApoio Then
            lookupApoios = TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosApoios.InitRegular(data.Date, data.Date.AddDays(1), 0)
            If SubSistema.TemProfissional(False) Then lookupApoiosProfissionais = TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupSumariosApoios.InitProfissional(data.Date, data.Date.AddDays(1), 0)
        End If
        Dim listaIdSumarios = lookupSumarios.GetIds()
        ' A lookup that was not built contributes an empty id list. The -1 fill below then applies
        ' to it.
        Dim listaIdSumariosApoio = If(lookupApoios Is Nothing, New List(Of Integer), lookupApoios.GetIds)
        Dim listaIdSumariosAtividades = If(lookupAktividade Is Nothing, New List(Of Integer), lookupAktividade.GetIds)
        Dim listaIdSumariosApoioProfissionais = If(SubSistema.TemProfissional(False) AndAlso lookupApoiosProfissionais IsNot Nothing, lookupApoiosProfissionais.GetIds, New List(Of Integer))
        ' Adding -1 keeps each IN list below non-empty.
        If listaIdSumarios.Any = False Then listaIdSumarios.Add(-1)
        If listaIdSumariosApoio.Any = False Then listaIdSumariosApoio.Add(-1)
        If listaIdSumariosApoioProfissionais.Any = False Then listaIdSumariosApoioProfissionais.Add(-1)
        If listaIdSumariosAtividades.Any = False Then listaIdSumariosAtividades.Add(-1)
        ' Grouping by summary keeps only the first reason per summary, so ToDictionary never sees
        ' a duplicate key.
        Dim listaSumariosIdMotivos = (From m In New GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumeradoCollection().Where(GalmelioDal.DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Sumario, SubSonic.Comparison.In, listaIdSumarios).Load Select m _
                                    Group By key = m.Fk_Sumario Into Group Select key, Fk_Motivo = Group.First().Fk_Motivo).ToDictionary(Function(x) x.key, Function(z) z.Fk_Motivo)
        Dim listaSumariosIdMotivosAtividades = (From m In New GalmelioDal.DALENSINOBASICO.SumarioActNaoLetivaMotivoNaoNumeradoCollection().Where(GalmelioDal.DALENSINOBASICO.SumarioActNaoLetivaMotivoNaoNumerado.Columns.Fk_Sumario, SubSonic.Comparison.In, listaIdSumariosAtividades).Load Select m _
                                    Group By key = m.Fk_Sumario Into Group Select key, Fk_Motivo = Group.First().Fk_Motivo).ToDictionary(Function(x) x.key, Function(z) z.Fk_Motivo)
        Dim listaSumariosIdMotivosApoio = (From m In New GalmelioDal.DALENSINOBASICO.SumarioApoioIndividualMotivoNaoNumeradoCollection().Where(GalmelioDal.DALENSINOBASICO.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, SubSonic.Comparison.In, listaIdSumariosApoio).Load Select m _
                                    Group By key = m.Fk_Sumario Into Group Select key, Fk_Motivo = Group.First().Fk_Motivo).ToDictionary(Function(x) x.key, Function(z) z.Fk_Motivo)
        ' Stays empty without the professional subsystem, so professional support summaries then
        ' show no reason.
        Dim listaSumariosIdMotivosApoioProfissional As New Dictionary(Of Integer, Integer)
        If isTemProfissional Then
            listaSumariosIdMotivosApoioProfissional = (From m In New BriteRix.DAL.SumarioApoioIndividualMotivoNaoNumeradoCollection().Where(BriteRix.DAL.SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, SubSonic.Comparison.In, listaIdSumariosApoioProfissionais).Load Select m _
                                    Group By key = m.Fk_Sumario Into Group Select key, Fk_Motivo = Group.First().Fk_Motivo).ToDictionary(Function(x) x.key, Function(z) z.Fk_Motivo)
        End If
        ' Every reason is loaded, and SetMotivo turns a reason id into its designation.
        Dim motivos = (From m In New GalmelioDal.DALIDENT.MotivosSumarioNaoNumeradoCollection().Load Select m).ToList
        ' Teacher names are hashed for the teachers of every row, from both apps.
        Dim hashProfessores = UtilService.DaIdentProfs(dt.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor))
        ' Despite its name, this table holds the professional-app rows. It feeds the professional
        ' class and discipline hashes.
        Dim dtPessoasDaTurmas = dt.SelectToDT(GalmelioDal.DALIDENT.Horario.Columns.AplicacaoOrigem & " = " & MilaLia.Core.Shared.AppItem.Galmelio360)
        Dim hashTurmas = UtilService.HashTurma((dtEnsinoBasico).Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma))
        Dim hashTurmasProfissional = UtilService.HashTurmaProfissional((dtPessoasDaTurmas).Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma))
        Dim hashDisciplinas = UtilService.HashDisciplinas(dtEnsinoBasico.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina))
        Dim hashDisciplinasProfissional = UtilService.HashDisciplinasProfissional(dtPessoasDaTurmas.Distinct(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina))
        Dim listaIdsAno = New List(Of Integer)
        ' Year and school ids from both class hashes are merged, so one year-name hash and one
        ' school hash serve both apps. Professional classes supply their school through
        ' Fk_EscolaAgrupamento.
        listaIdsAno.AddRange((hashTurmas).Select(Function(x) x.Value.Fk_Ano).ToList)
        listaIdsAno.AddRange((hashTurmasProfissional).Select(Function(x) x.Value.Fk_Ano).ToList)
        Dim listaIdsEscola = New List(Of Integer)
        listaIdsEscola.AddRange((hashTurmas).Select(Function(x) x.Value.Fk_Escola).ToList)
        listaIdsEscola.AddRange((hashTurmasProfissional).Select(Function(x) x.Value.Fk_EscolaAgrupamento).ToList)
        Dim hashNomeAnoEscolar As Dictionary(Of Integer, GalmelioDal.DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(listaIdsAno)
        Dim hashEscolas As Dictionary(Of Integer, GalmelioDal.DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(listaIdsEscola)
        Dim turmaService = New TurmaServiceNovoLayout
        ' The result is read by teaching-level id. Each value tells which NivelEnsino kinds that
        ' level matches, and the CEF and Vocacional filter below uses it.
        Dim dicVerificaNiveis = turmaService.VerificaNiveis(hashNomeAnoEscolar.Select(Function(l) l.Value.Fk_NivelEnsino))

        Dim resultado = New List(Of Evento)
        ' All rows of dt are walked, from both apps. The regular-only table above serves only the
        ' lookups.
        For Each r As DataRow In dt.Rows
            Dim data1 = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1))
            Dim hora_inicio = r.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraInicio)
            Dim hora_termo = r.Try(GalmelioDal.DALIDENT.Horario.Columns.HoraTermo)
            Dim idTurma = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Turma, 0)
            Dim idDisciplina = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Disciplina, 0)
            Dim idGrupoOpcao = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim idProfessor = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_Professor, 0)
            Dim turno = r.Try(GalmelioDal.DALIDENT.Horario.Columns.NumeroTurno, 0)
            Dim idTipoDisciplina = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0)

            Dim idProfAtividade = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva, 0)
            Dim idAtividade = r.Try(GalmelioDal.DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva, 0)
            Dim grupoApoio = r.Try(GalmelioDal.DALIDENT.Horario.Columns.GrupoApoio)
            ' A row without an app value counts as the regular app.
            Dim app = r.Try(GalmelioDal.DALIDENT.Horario.Columns.AplicacaoOrigem, AppItem.Galmelio)
            ' Rows with a negative teacher id are never listed.
            If idProfessor < 0 Then Continue For

            Dim anoId = 0
            Dim escolaId = 0
            Dim designacaoTurma = ""
            If app = AppItem.Galmelio Then
                ' A class missing from the hash yields a new Turma, so the year, school and
                ' designation fall back to its defaults.
                Dim turma = hashTurmas.Try(idTurma, New GalmelioDal.DALENSINOBASICO.Turma)
                anoId = turma.Fk_Ano
                escolaId = turma.Fk_Escola
                designacaoTurma = turma.Designacao
            Else
                Dim turma = hashTurmasProfissional.Try(idTurma, New BriteRix.DAL.Turma)
                anoId = turma.Fk_Ano
                escolaId = turma.Fk_EscolaAgrupamento
                designacaoTurma = turma.Designacao
            End If
            ' A year missing from the hash yields a new NomeAnoEscolar. Its level then finds no
            ' entry, and the row passes the level filter.
            Dim ano = hashNomeAnoEscolar.Try(anoId, New GalmelioDal.DALIDENT.NomeAnoEscolar)
            Dim dicNiveisEncontrados = dicVerificaNiveis.Try(ano.Fk_NivelEnsino, New Dictionary(Of NivelEnsino, Boolean))
            ' From school year 2019, classes whose year belongs to the CEF or Vocacional levels
            ' are left out.
            If anoLetivo >= 2019 AndAlso (dicNiveisEncontrados.Try(NivelEnsino.CEF, False) OrElse dicNiveisEncontrados.Try(NivelEnsino.Vocacional, False)) Then Continue For
            Dim evento = New Evento
            Dim emFalta = False
            Dim eventoEmFalta = False
            ' Absence is checked by kind in a fixed order: activity first, then support group,
            ' then ordinary lesson. A row carrying both an activity and a group is checked as an
            ' activity.
            If idAtividade > 0 Then
                eventoEmFalta = lookupActividade.TemFalta(idProfessor, data1, hora_inicio, hora_termo, idTurma, idDisciplina, idAtividade)
            ElseIf String.IsNullOrWhiteSpace(grupoApoio) = False Then
                eventoEmFalta = lookupApoio.TemFalta(idProfessor, data1, hora_inicio, hora_termo, grupoApoio)
            Else
                eventoEmFalta = lookupAulaLecionada.TemFalta(idProfessor, data1, hora_inicio, hora_termo, idTurma, idDisciplina, idGrupoOpcao, idTipoDisciplina, turno)
            End If

            ' An absent event keeps SemNumeracao False and no summary id, so it only appears when
            ' semNumeracao is False.
            If eventoEmFalta Then
                evento.Estado = EstadoEventoEmFalta.Falta
                emFalta = True
            End If
            If emFalta = False Then
                ' When incluirAtividades or incluirApoio is off, an activity or support row falls
                ' through to the lesson-summary lookup in the Else branch.
                If idAtividade > 0 AndAlso incluirAtividades Then
                    Dim sumario = lookupAktividade.GetSumario(idProfessor, data1, hora_inicio, hora_termo, idTurma, idAtividade, idProfAtividade)
                    Me.SetEstadoEMotivo(evento, sumario, motivos, listaSumariosIdMotivosAtividades)
                ElseIf String.IsNullOrEmpty(grupoApoio) = False AndAlso incluirApoio Then
                    ' Regular-app support rows use the regular support lookup and the regular
                    ' reason map.
                    If app = AppItem.Galmelio Then
                        Dim sumario = lookupApoios.GetSumario(idProfessor, data1, hora_inicio, hora_termo, idDisciplina, grupoApoio)
                        Me.SetEstadoEMotivo(evento, sumario, motivos, listaSumariosIdMotivosApoio)
                    End If
                    ' Professional support events without the professional subsystem get no state
                    ' or summary.
                    If app = AppItem.Galmelio360 AndAlso isTemProfissional Then
                        Dim sumario = lookupApoiosProfissionais.GetSumario(idProfessor, data1, hora_inicio, hora_termo, idDisciplina, grupoApoio)
                        Me.SetEstadoEMotivo(evento, sumario, motivos, listaSumariosIdMotivosApoioProfissional)
                    End If
                Else
                    ' The summary is matched without the teacher id. The teacher is only checked
                    ' in the TemSumario call below.
                    Dim sumario = lookupSumarios.GetSumario(data1, hora_inicio, hora_termo, idTurma, idDisciplina, idGrupoOpcao, idTipoDisciplina, turno)
                    If sumario Is Nothing Then
                        evento.Estado = EstadoEventoEmFalta.NaoElaborado
                    Else
                        ' TemSumario also receives the teacher id. A summary that exists but fails
                        ' this check is shown as NaoAssinado.
                        If lookupSumarios.TemSumario(idProfessor, data1, hora_inicio, hora_termo, idTurma, idDisciplina, idGrupoOpcao, idTipoDisciplina, turno) Then
                            evento.Estado = EstadoEventoEmFalta.Elaborado
                        Else
                            evento.Estado = EstadoEventoEmFalta.NaoAssinado
                        End If
                        ' SetMotivo runs for both Elaborado and NaoAssinado, so an unsigned
                        ' summary still carries its id, flag and reason.
                        Me.SetMotivo(evento, sumario, motivos, listaSumariosIdMotivos)
                    End If
                End If
            End If

            ' The filter runs after the state is worked out because SemNumeracao comes from the
            ' matched summary.
            If evento.SemNumeracao <> semNumeracao Then Continue For

            ' A missing school yields a new EscolasAgrupamento, whose NomeEscola is then used as
            ' it stands.
            Dim escolaItem = hashEscolas.Try(escolaId, New GalmelioDal.DALIDENT.EscolasAgrupamento)
            Dim nomeDisciplina = ""
            ' The discipline name comes from the hash of the row's app. Any other app value leaves
            ' it empty.
            If app = AppItem.Galmelio Then nomeDisciplina = hashDisciplinas.Try(idDisciplina, New GalmelioDal.DALENSINOBASICO.Disciplina).NomeExtenso
            If app = AppItem.Galmelio360 Then nomeDisciplina = hashDisciplinasProfissional.Try(idDisciplina, New BriteRix.DAL.Disciplina).NomeExtenso
            Dim professor = hashProfessores.Try(idProfessor, New GalmelioDal.DALIDENT.Professor)

            ' An activity name replaces the discipline name. A support group is appended, for
            ' example "Português (G2)".
            If idAtividade > 0 Then nomeDisciplina = New GalmelioDal.DALENSINOBASICO.ActividadesNaoLectiva(idAtividade).Actividade
            If String.IsNullOrEmpty(grupoApoio) = False Then nomeDisciplina &= " (" & grupoApoio & ")"

            ' Here a support group takes precedence over an activity, while the absence check
            ' above gave the activity precedence. For example, a row with both is listed as
            ' IsApoio.
            If String.IsNullOrEmpty(grupoApoio) = False Then
                evento.GrupoApoio = grupoApoio
                evento.IsApoio = True
            ElseIf idAtividade > 0 Then
                evento.IdAtividade = idAtividade
                evento.IsAtividade = True
            Else : evento.IsDisciplina = True
            End If
            ' Kept so that MarcarEventosComNumeracao can pick the DAL of the right app for support
            ' events.
            evento.App = app
            evento.Ano = ano.NomeAbreviadoParaTurma
            evento.AnoId = anoId
            evento.Dia = data1
            evento.Disciplina = nomeDisciplina
            evento.DisciplinaId = idDisciplina
            evento.Escola = escolaItem.NomeEscola
            evento.EscolaId = escolaId
            evento.GrupoOpcaoId = idGrupoOpcao
            evento.HoraInicio = hora_inicio
            evento.HoraTermo = hora_termo
            evento.Professor = professor.Nome
            evento.ProfessorId = idProfessor
            evento.TipoDisciplinaId = idTipoDisciplina
            evento.Turma = designacaoTurma
            evento.TurmaId = idTurma
            evento.Turno = turno
            ' Carried so that GetIdAtividadeProfessor can return it directly when it is positive,
            ' without a database lookup.
            evento.IdAtividadeProfessor = idProfAtividade
            resultado.Add(evento)
        Next
        ' Events are returned in timetable row order, after the negative-teacher, level and
        ' SemNumeracao filters.
        Return resultado
    End Function

    ''' <summary>
    ''' A missing summary means NaoElaborado. Support and activity summaries have no signature
    ''' check, so any found summary counts as Elaborado.
    ''' </summary>
    Private Sub SetEstadoEMotivo(item As Evento, summary As TalroZo.GLOBAL_.MonitorizacaoSumarios.SumarioSimples, listaMotivosBase As List(Of GalmelioDal.DALIDENT.MotivosSumarioNaoNumerado), hashIdSumarioIdMotivo As Dictionary(Of Integer, Integer))
        ' A missing summary leaves SumarioId at 0 and SemNumeracao False, so such an event only
        ' appears when semNumeracao is False.
        If summary Is Nothing Then
            item.Estado = EstadoEventoEmFalta.NaoElaborado
        Else
            item.Estado = EstadoEventoEmFalta.Elaborado
            SetMotivo(item, summary, listaMotivosBase, hashIdSumarioIdMotivo)
        End If
    End Sub
    ''' <summary>
    ''' For unnumbered summaries Motivo becomes the reason designation, and is left unset when the
    ''' reason id is 0 or not in the list. For numbered summaries Motivo holds the summary
    ''' description.
    ''' </summary>
    Private Sub SetMotivo(item As Evento, summary As TalroZo.GLOBAL_.MonitorizacaoSumarios.SumarioSimples, listaMotivosBase As List(Of GalmelioDal.DALIDENT.MotivosSumarioNaoNumerado), hashIdSumarioIdMotivo As Dictionary(Of Integer, Integer))
        ' SumarioId is set before the SemNumeracao test, so an unnumbered summary keeps its id for
        ' MarcarEventosComNumeracao even when it has no reason.
        item.SumarioId = summary.Id
        item.SemNumeracao = summary.SemNumeracao
        If item.SemNumeracao Then
            ' Worked example: with the map {12: 3} and summary 12, idMotivo is 3, and Motivo
            ' becomes the Designacao of the reason whose key is 3. A summary missing from the map
            ' gives 0, and Motivo stays unset.
            Dim idMotivo = hashIdSumarioIdMotivo.Try(item.SumarioId, 0)
            If idMotivo > 0 AndAlso listaMotivosBase.Any(Function(x) x.Pk_MotivosSumarioNaoNumerado = idMotivo) Then item.Motivo = listaMotivosBase.Find(Function(x) x.Pk_MotivosSumarioNaoNumerado = idMotivo).Designacao
        Else : item.Motivo = summary.Descricao
        End If
    End Sub

    ''' <summary>
    ''' One timetable slot for the day. Exactly one of IsApoio, IsAtividade and IsDisciplina is set
    ''' by GetAnalasysData, and SumarioId stays 0 when no summary was matched.
    ''' </summary>
    Public Class Evento
        Public Property SumarioId As Integer
        Public Property AnoId As Integer
        Public Property Ano As String
        Public Property TurmaId As Integer
        Public Property Turma As String
        Public Property EscolaId As Integer
        Public Property Escola As String
        Public Property DisciplinaId As Integer
        Public Property GrupoOpcaoId As Integer
        Public Property TipoDisciplinaId As Integer
        Public Property Disciplina As String
        ''' <summary>
        ''' Only the date part is used by DataInicio and DataTermo. The time comes from HoraInicio
        ''' and HoraTermo.
        ''' </summary>
        Public Property Dia As Date
        ''' <summary>
        ''' Times are kept as text. They serve as dictionary keys for the slot lookup and as query
        ''' parameters, and they are parsed by DataInicio and DataTermo.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property ProfessorId As Integer
        Public Property Professor As String
        Public Property Turno As Integer
        ''' <summary>
        ''' Falta, NaoElaborado, Elaborado or NaoAssinado, as worked out by GetAnalasysData. It is
        ''' left unset when a support or activity row has its lookup switched off.
        ''' </summary>
        Public Property Estado As EstadoEventoEmFalta
        ''' <summary>
        ''' This value is compared with the semNumeracao argument to decide whether the event is
        ''' listed.
        ''' </summary>
        Public Property SemNumeracao As Boolean
        ''' <summary>
        ''' Holds the reason designation for unnumbered summaries and the summary description for
        ''' numbered ones.
        ''' </summary>
        Public Property Motivo As String
        Public Property GrupoApoio As String
        Public Property IdAtividade As Integer
        ''' <summary>
        ''' The teacher-activity link from the timetable row. When positive, it is used as is by
        ''' GetIdAtividadeProfessor.
        ''' </summary>
        Public Property IdAtividadeProfessor As Integer
        Public Property IsApoio As Boolean
        Public Property IsAtividade As Boolean
        Public Property IsDisciplina As Boolean
        ''' <summary>
        ''' Selects which DAL, tables and numbering service MarcarEventosComNumeracao uses for
        ''' support events.
        ''' </summary>
        Public Property App As AppItem

        ''' <summary>
        ''' The text from To_ddmmyyyy_ZeroPadded and HoraInicio is joined with a space and parsed
        ''' with the current culture, so the culture must read that date text. A blank or malformed
        ''' time makes Date.Parse throw.
        ''' </summary>
        Public ReadOnly Property DataInicio() As DateTime
            Get
                Return Date.Parse(Dia.To_ddmmyyyy_ZeroPadded & " " & HoraInicio)
            End Get
        End Property

        ''' <summary>
        ''' Parses the same way as DataInicio, but with HoraTermo, so the same culture and format
        ''' requirements apply.
        ''' </summary>
        Public ReadOnly Property DataTermo() As DateTime
            Get
                Return Date.Parse(Dia.To_ddmmyyyy_ZeroPadded & " " & HoraTermo)
            End Get
        End Property

    End Class

End Class
End Namespace
