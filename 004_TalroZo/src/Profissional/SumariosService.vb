' Serves the professional-education modality with three groups of operations on lesson summaries:
' finding scheduled lessons that lack a summary or fall under a teacher absence, reporting the
' summary status of one schedule event, and deleting or moving summaries. Overloads that take
' DTOHorario or DTOHorarioDocente wrap the argument in a DTOHorarioDocenteConjunto and delegate,
' so the logic lives in one place. Most instance methods first check that the schedule belongs to
' the Profissional modality and return an empty or default result otherwise. Deletions save
' archive copies before removing summaries, attachments, addenda and linked student absences, and
' large ID lists are sent in chunks of 2000. Shared validators decide, from configured day and
' minute limits, course-director rights, IP ranges and per-class settings, whether a summary or
' absence may still be written.
Imports BriteRix

Imports InovarDal
Imports TalroZo.DALDTOs
Imports BriteRix.DAL
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios

Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports DALIDENT = InovarDal.DALIDENT
Imports DALIMAGENS = InovarDal.DALIMAGENS
Imports ProfessorService = BriteRix.DAL.ProfessorService
Imports AnoLectivoService = BriteRix.DAL.AnoLectivoService
Imports TurmaService = BriteRix.DAL.TurmaService
Imports HorariosService = TalroZo.EnsinoBasico.HorariosService

Namespace Profissional
''' <summary>
''' Stateless service: each method creates the helper services it needs locally, so instances hold
''' no data between calls.
''' </summary>
Public Class SumariosService

#Region " FALTAS DO PROFESSOR"

    ''' <summary>
    ''' Builds the list of dated lessons between dataInicio and dataTermo that either fall under a
    ''' recorded teacher absence (Falta) or have no summary (NaoElaborado). One query loads the
    ''' dated schedule slots and a second loads the teacher-shift assignments with their validity
    ''' periods. Each slot is then tested against absence and summary lookups built once up front,
    ''' and reported slots are enriched from in-memory dictionaries. An idProfessorOpcional of 0 or
    ''' less means all teachers.
    ''' </summary>
    Public Function GetEventosEmFalta(dataInicio As Date, dataTermo As Date, anoLetivo As Integer, idProfessorOpcional As Integer, Optional sumariosAntesDe? As Date = Nothing) As List(Of GLOBAL_.SumariosService.EventoEmFalta)
        ' Used only to build the BETWEEN condition on the slot date.
        Dim _utils As New GLOBAL_.UtilService
        ' Used to ask whether a teacher covers every shift of a class and discipline when a slot
        ' has no shift number.
        Dim _profServ As New DAL.ProfessorWebServise

        Dim eventosEmFalta As New List(Of GLOBAL_.SumariosService.EventoEmFalta)

        ' Teacher-shift assignments for the school year, each with its Inicio/Fim validity period.
        ' The option group is turned from NULL into 0 so that the in-memory filters below can
        ' compare it with "= 0". The discipline type is fixed at 0, matching the tipoDisciplinaID
        ' used in the loop.
        Dim qryEvents As SubSonic.SqlQuery = DB.Select(
                "DISTINCT " & DAL.ProfessorTurno.Columns.Fk_Professor,
                DAL.Turma.Columns.Pk_Turma,
                DAL.MatrizCurricular.Columns.Fk_Disciplina,
                "ISNULL(" & DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS Fk_GrupoOpcaoDisciplinar",
                "0 AS Fk_TipoDisciplina",
                DAL.ProfessorTurno.Columns.Inicio,
                DAL.ProfessorTurno.Columns.Fim,
                DAL.OfertaTurno.Columns.Numero
                ) _
            .From(DAL.DistribuicaoCurricular.Schema) _
            .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn, DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
            .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn) _
            .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
        ' Narrows the assignments to one teacher only when a positive id is given.
        If idProfessorOpcional > 0 Then
            qryEvents.And(DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessorOpcional)
        End If
        Dim dtEvents As DataTable = qryEvents.ExecuteDataSet().Tables(0)

        ' Dated schedule slots with their teacher, class, discipline and curriculum line. The
        ' shift join is a left join, so slots with no shift come back with Numero 0. The WHERE
        ' clause is appended as text after the generated SELECT. Slots with no class (NULL or 0)
        ' are excluded. The @idProfessorOpcional parameter is always supplied, even when its
        ' condition is not added.
        Dim dados As DataTable = Q(1,
                                   DB.Select(
                                        DAL.HorarioData.Pk_HorarioDatasColumn.QualifiedName,
                                        DAL.HorarioData.DataColumn.QualifiedName,
                                        DAL.HorarioData.HoraInicioColumn.QualifiedName,
                                        DAL.HorarioData.HoraTermoColumn.QualifiedName,
                                        "ISNULL(" & DAL.OfertaTurno.NumeroColumn.QualifiedName & ", 0) " & DAL.OfertaTurno.Columns.Numero,
                                        DAL.HorarioProfessore.Fk_ProfessorColumn.QualifiedName,
                                        DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                        DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName,
                                        DAL.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                        "ISNULL(" & DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) " & DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                        "0 TipoDisciplinaId",
                                        DAL.HorarioData.Columns.Fk_OfertaCurricular
                                        ) _
                                        .From(DAL.HorarioData.Schema) _
                                        .InnerJoin(DAL.HorarioProfessore.Fk_HorarioDatasColumn, DAL.HorarioData.Pk_HorarioDatasColumn) _
                                        .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.HorarioData.Fk_OfertaCurricularColumn) _
                                        .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                        .LeftOuterJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.HorarioData.Fk_OfertaTurnoColumn) _
                                        .BuildSqlStatement() & _
                                             " WHERE " & _utils.SQLIsBetweenParam(DAL.HorarioData.DataColumn.QualifiedName, "@dataInicio", "@dataTermoMinima") & _
                                             " AND ISNULL(" & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", 0) > 0" & _
                                             If(idProfessorOpcional > 0, " AND " & DAL.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " = @idProfessorOpcional ", ""),
                                   Parameter("dataInicio", dataInicio),
                                   Parameter("dataTermoMinima", dataTermo),
                                   Parameter("idProfessorOpcional", idProfessorOpcional)
                                   )

        ' Lookup dictionaries are filled once from the distinct ids present in the slots, so the
        ' loop below runs no per-row queries for names.
        Dim hashDisciplinas As Dictionary(Of Integer, DAL.Disciplina) = EnsinoBasico.UtilService.HashDisciplinasProfissional(Data.DataTables.Distinct(dados, DAL.MatrizCurricular.Columns.Fk_Disciplina))
        Dim hashProfessoresIdent As Dictionary(Of Integer, DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(Data.DataTables.Distinct(dados, DAL.HorarioProfessore.Columns.Fk_Professor))
        Dim hashTurmas As Dictionary(Of Integer, DAL.Turma) = EnsinoBasico.UtilService.HashTurmaProfissional(Data.DataTables.Distinct(dados, DAL.OfertaCurricular.Columns.Fk_Turma))
        ' Year and school names are keyed by the class fields Fk_Ano and Fk_EscolaAgrupamento, so
        ' they depend on the class dictionary built just above.
        Dim hashNomeAnoEscolar As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar((From x In hashTurmas Select x.Value.Fk_Ano))
        Dim hashNomeEscolaAgrupamento As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento((From x In hashTurmas Select x.Value.Fk_EscolaAgrupamento))

        ' The slot query is not filtered by school year, so classes belonging to another year are
        ' collected here and their slots are skipped in the loop.
        Dim turmas As List(Of Integer) = (From t In hashTurmas.Values Where t.AnoLectivo <> anoLetivo Select t.Pk_Turma).ToList()

        ' Detached template row (created but never added to dtEvents), reused for every slot whose
        ' teacher does not cover all shifts. Its Inicio and Fim are both Date.MinValue, so the
        ' period test further down checks the lesson day against a zero-width range at
        ' Date.MinValue.
        Dim rowDefault As DataRow = dtEvents.NewRow

        rowDefault(DAL.ProfessorTurno.Columns.Inicio) = Date.MinValue
        rowDefault(DAL.ProfessorTurno.Columns.Fim) = Date.MinValue

        ' Restricts the summary lookup to the curricular offers that actually appear in the slots.
        Dim idsOfertaCurricularDados As List(Of Integer) = Data.DataTables.Distinct(dados, DAL.HorarioData.Columns.Fk_OfertaCurricular)

        ' Summaries are looked up only up to the day before sumariosAntesDe, and only when that
        ' day is earlier than dataTermo. Example: dataTermo 31 March and sumariosAntesDe 15 March
        ' 10:00 give 14 March; with sumariosAntesDe 5 April, the day before is 4 April, which is
        ' not earlier, so 31 March is kept.
        Dim dataTermoMonitorizacao As Date = If(sumariosAntesDe.HasValue AndAlso sumariosAntesDe.Value.Date.AddDays(-1) < dataTermo, sumariosAntesDe.Value.Date.AddDays(-1), dataTermo)
        ' The summary lookup is built once for the whole range and queried per slot with
        ' TemSumario.
        Dim sumarios As LookupSumarios = LookupSumarios.InitProfissional(dataInicio, dataTermoMonitorizacao, idsOfertaCurricularDados, idProfessorOpcional)
        Dim faltas As New LookupFaltasProfessor(dataInicio, dataTermo, 1, 0)

        For Each row In dados.Rows
            With CType(row, DataRow)
                ' A NULL date becomes 1 January 1900, which then fails the range test on the
                ' lesson end time below.
                Dim diaEvento = .Try(DAL.HorarioData.Columns.Data, New Date(1900, 1, 1))

                Dim horainicio As String = .Try(DAL.HorarioData.Columns.HoraInicio)
                Dim horatermo As String = .Try(DAL.HorarioData.Columns.HoraTermo)
                Dim idTurma As Integer = .Try(DAL.OfertaCurricular.Columns.Fk_Turma, 0)
                Dim idDisciplina As Integer = .Try(DAL.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim idGrupoOpcao As Integer = .Try(DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idMatrizCurricular As Integer = .Try(DAL.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                Dim idProfessor As Integer = .Try(DAL.HorarioProfessore.Columns.Fk_Professor, 0)
                Dim numTurno As Integer = .Try(DAL.OfertaTurno.Columns.Numero, 0)
                Dim tipoDisciplinaID As Integer = 0



                ' Skips slots of classes from another school year (see turmas above).
                If turmas.Contains(idTurma) Then Continue For

                ' The test uses the lesson end time, not its start. Example: with dataTermo 10
                ' March 12:00, a lesson on 10 March from 11:00 to 12:30 ends after dataTermo and
                ' is skipped.
                If idProfessor < 0 OrElse Not Dates.IsBetween(diaEvento.AddTime(horatermo), dataInicio, dataTermo) Then
                    Continue For
                End If

                Dim eventoEmFalta = New GLOBAL_.SumariosService.EventoEmFalta

                Dim estaEmFalta As Boolean = False

                '#####################################################################################################################
                '#####################################################################################################################
                '#####################################################################################################################

                'I: VALIDAÇOES
                Dim temFalta As Boolean = faltas.TemFalta(idProfessor, diaEvento, horainicio, horatermo, idTurma, idDisciplina, idGrupoOpcao, tipoDisciplinaID, numTurno, True)
                ' An absence wins: the summary check below runs only for slots that are not
                ' covered by an absence, so a slot gets exactly one Estado.
                If temFalta Then
                    eventoEmFalta.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                    estaEmFalta = True
                End If

                ' Absence and summary are matched on the same keys: day, start and end time,
                ' class, discipline, option group, discipline type and shift number.
                If Not estaEmFalta Then
                    Dim temSumario = sumarios.TemSumario(diaEvento, horainicio, horatermo, idTurma, idDisciplina, idGrupoOpcao, tipoDisciplinaID, numTurno)
                    If Not temSumario Then
                        eventoEmFalta.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                        estaEmFalta = True
                    End If
                End If


                ' A slot that has a summary and no absence is not reported.
                If Not estaEmFalta Then
                    Continue For
                End If
                '#####################################################################################################################
                '#####################################################################################################################
                '#####################################################################################################################

                Dim rowsProfessorTurma As DataRow()

                ' Shift number 0 means the slot has no shift. When the teacher covers every shift,
                ' all of that teacher's assignments for the class and discipline are eligible
                ' regardless of shift; otherwise the template row stands in, with its
                ' Date.MinValue period.
                If numTurno = 0 Then

                    If _profServ.CheckProfessorDaTodosTurnos(idTurma, idDisciplina, idProfessor) Then
                        ' The filter string is built from integer ids, so no quoting is needed in
                        ' the DataTable expression.
                        rowsProfessorTurma = dtEvents.Select(
                             String.Join(" AND ", {
                                                    DAL.ProfessorTurno.Columns.Fk_Professor & " = " & idProfessor,
                                                    DAL.Turma.Columns.Pk_Turma & " = " & idTurma,
                                                    DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & idGrupoOpcao,
                                                    DAL.MatrizCurricular.Columns.Fk_Disciplina & " = " & idDisciplina
                                                   }
                                         )
                             )
                    Else
                        ' The shared template is overwritten for each slot that reaches this
                        ' branch; the array holding it is used before the next iteration changes
                        ' it again.
                        rowDefault.Item(DAL.ProfessorTurno.Columns.Fk_Professor) = idProfessor
                        rowDefault.Item(DAL.Turma.Columns.Pk_Turma) = idTurma
                        rowDefault.Item(DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) = idGrupoOpcao
                        rowDefault.Item(DAL.MatrizCurricular.Columns.Fk_Disciplina) = idDisciplina
                        rowsProfessorTurma = {rowDefault}
                    End If
                Else
                    ' Slots tied to a shift match only assignments with the same shift number.
                    rowsProfessorTurma = dtEvents.Select(
                             String.Join(" AND ", {
                                                    DAL.ProfessorTurno.Columns.Fk_Professor & " = " & idProfessor,
                                                    DAL.Turma.Columns.Pk_Turma & " = " & idTurma,
                                                    DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & idGrupoOpcao,
                                                    DAL.MatrizCurricular.Columns.Fk_Disciplina & " = " & idDisciplina,
                                                    DAL.OfertaTurno.Columns.Numero & " = " & numTurno
                                                   }
                                         )
                             )
                End If


                ' Each lookup falls back to a new empty object, so a missing class, year, school,
                ' discipline or teacher yields blank fields instead of an exception.
                Dim turma As DAL.Turma = hashTurmas.Try(idTurma, New DAL.Turma)
                Dim ano As DALIDENT.NomeAnoEscolar = hashNomeAnoEscolar.Try(turma.Fk_Ano, New DALIDENT.NomeAnoEscolar)
                Dim escola As DALIDENT.EscolasAgrupamento = hashNomeEscolaAgrupamento.Try(turma.Fk_EscolaAgrupamento, New DALIDENT.EscolasAgrupamento)
                Dim disciplina As DAL.Disciplina = hashDisciplinas.Try(idDisciplina, New DAL.Disciplina)
                Dim professor As DALIDENT.Professor = hashProfessoresIdent.Try(idProfessor, New DALIDENT.Professor)
                Dim nomeProfessor = professor.Nome
                ' The " (*)" marker is added only when some assignment rows match and none of
                ' their periods contains the lesson day. An empty match adds no marker. Null
                ' periods default to 1 January 1900, a range that a school-year lesson day does
                ' not fall in.
                If rowsProfessorTurma.Length > 0 Then
                    If Not rowsProfessorTurma.Any(Function(x) Dates.IsBetween(diaEvento, _
                                                                              x.Try(DAL.ProfessorTurno.Columns.Inicio, New Date(1900, 1, 1)), _
                                                                              x.Try(DAL.ProfessorTurno.Columns.Fim, New Date(1900, 1, 1))
                                                                              )) Then
                        nomeProfessor &= " (*)"
                    End If
                End If

                ' Copies the resolved names, the ids from the slot and the computed Estado into
                ' the event; Ano and Escola come from the class record, not from the slot.
                eventoEmFalta.Ano = ano.NomeAbreviadoParaTurma
                eventoEmFalta.AnoId = turma.Fk_Ano
                eventoEmFalta.Dia = diaEvento
                eventoEmFalta.Disciplina = disciplina.NomeExtenso
                eventoEmFalta.DisciplinaId = idDisciplina
                eventoEmFalta.Escola = escola.NomeEscola
                eventoEmFalta.EscolaId = turma.Fk_EscolaAgrupamento
                eventoEmFalta.CodigoEscolaMISI = escola.CodigoEscolaMISI
                eventoEmFalta.GrupoOpcaoId = idGrupoOpcao
                eventoEmFalta.HoraInicio = horainicio
                eventoEmFalta.HoraTermo = horatermo
                eventoEmFalta.Professor = nomeProfessor
                eventoEmFalta.ProfessorId = idProfessor
                eventoEmFalta.ProfessorNIF = professor.NumeroContribuinte
                eventoEmFalta.TipoDisciplinaId = tipoDisciplinaID
                eventoEmFalta.Turma = turma.Designacao
                eventoEmFalta.TurmaId = idTurma
                eventoEmFalta.Turno = numTurno
                eventoEmFalta.ModalidadeEnsino = ModalidadeDeEnsino.Profissional
                eventoEmFalta.MatrizCurricularId = idMatrizCurricular
                eventosEmFalta.Add(eventoEmFalta)
            End With
        Next


        ' Events are in the order of the slot query, which has no ORDER BY.
        Return eventosEmFalta
    End Function

#End Region

#Region "OTHER"

    ''' <summary>
    ''' Row shape read back from the summary lookup query; the property names match the selected
    ''' column names.
    ''' </summary>
    Private Class DadosSumarioExistente
        Public Property Pk_ProfessorSumario As Integer
        Public Property SumarioNaoNumerado As Boolean
    End Class

    ''' <summary>
    ''' Wraps a plain schedule and delegates to the DTOHorarioDocenteConjunto overload.
    ''' </summary>
    Public Function DaIdSumario(schedule As TalroZo.DALDTOs.DTOHorario) As Integer

        Return DaIdSumario(New DTOHorarioDocenteConjunto(schedule))

    End Function

    ''' <summary>
    ''' Wraps a teaching schedule and delegates to the DTOHorarioDocenteConjunto overload.
    ''' </summary>
    Public Function DaIdSumario(schedule As DTOHorarioDocente) As Integer

        Return DaIdSumario(New DTOHorarioDocenteConjunto(schedule))

    End Function

    ''' <summary>
    ''' Returns the id of the existing summary for the schedule's class and shift, or 0 when there
    ''' is none or the schedule is not Profissional.
    ''' </summary>
    Public Function DaIdSumario(schedule As DTOHorarioDocenteConjunto) As Integer

        Dim dadosSumario = DaDadosSumarioExistente(schedule, schedule.FK_Turma, schedule.FK_OfertaTurno)

        If dadosSumario Is Nothing OrElse dadosSumario.Pk_ProfessorSumario = 0 Then

            Return 0

        Else

            Return dadosSumario.Pk_ProfessorSumario

        End If

    End Function

    ''' <summary>
    ''' Finds the summary for the schedule's day, discipline and start time in the given class,
    ''' accepting either the whole-class value 0 or the given shift. Sorting by shift descending
    ''' puts a shift-specific summary ahead of a whole-class one. Example: rows with Fk_OfertaTurno
    ''' 0 and 57 return the row with 57. Class and shift are passed separately so callers can try
    ''' each pair of a joint schedule.
    ''' </summary>
    Private Function DaDadosSumarioExistente(schedule As DTOHorarioDocenteConjunto, pkTurma As Integer, pkOfertaTurno As Integer) As DadosSumarioExistente

        If schedule.ModalidadeDeEnsino <> ModalidadeDeEnsino.Profissional Then
            Return Nothing
        End If

        Dim _utils As New GLOBAL_.UtilService

        Dim strSql = DB.Select(" distinct " & DAL.ProfessorSumario.Columns.Pk_ProfessorSumario, DAL.ProfessorSumario.Columns.Fk_OfertaTurno, DAL.ProfessorSumario.Columns.SumarioNaoNumerado).From(ProfessorSumario.Schema).BuildSqlStatement()

        ' The date condition comes from the utility helper, which compares the date part only; the
        ' other values go in as parameters.
        strSql &= " WHERE " & _utils.SQLDateEqual(ProfessorSumario.Columns.DataSumario, schedule.Dia) & " AND " & DAL.ProfessorSumario.Columns.Fk_Disciplina & " = @pkDisciplina " _
                & " AND " & DAL.ProfessorSumario.Columns.Fk_Turma & " = @pkTurma " _
                & " AND " & DAL.ProfessorSumario.Columns.Fk_OfertaTurno & " IN (0, @pkOfertaTurno)" _
                & " AND " & DAL.ProfessorSumario.Columns.HoraInicio & " = @horaInicio " _
                & " ORDER BY " & DAL.ProfessorSumario.Columns.Fk_OfertaTurno & " DESC"

        ' Nothing is returned when no row matches, and callers check for both Nothing and an id of
        ' 0.
        Return Q(1,
                 strSql,
                 Parameter("pkDisciplina", schedule.FK_Disciplina),
                 Parameter("pkTurma", pkTurma),
                 Parameter("pkOfertaTurno", pkOfertaTurno),
                 Parameter("horaInicio", schedule.HoraInicio)
                 ).ToTypedList(Of DadosSumarioExistente).FirstOrDefault


    End Function

    ''' <summary>
    ''' Wraps a plain schedule and delegates to the DTOHorarioDocenteConjunto overload.
    ''' </summary>
    Public Function GetSummaryEventStatus(schedule As TalroZo.DALDTOs.DTOHorario, anoLectivo As Integer, Optional marcaSubstituicoes As Boolean = False) As EnsinoBasico.SumariosService.EventStatus

        Return GetSummaryEventStatus(New DTOHorarioDocenteConjunto(schedule), anoLectivo, marcaSubstituicoes)

    End Function

    ''' <summary>
    ''' Wraps a teaching schedule and delegates to the DTOHorarioDocenteConjunto overload.
    ''' </summary>
    Public Function GetSummaryEventStatus(schedule As DTOHorarioDocente, anoLectivo As Integer, Optional marcaSubstituicoes As Boolean = False) As EnsinoBasico.SumariosService.EventStatus

        Return GetSummaryEventStatus(New DTOHorarioDocenteConjunto(schedule), anoLectivo, marcaSubstituicoes)

    End Function


    ''' <summary>
    ''' Fills an EventStatus by schedule kind: a role (ECargo) checks the non-teaching activity
    ''' summary, support (EApoio) checks the summaries of each support group, and anything else is
    ''' treated as a class lesson. IsMissed is computed afterwards for every Profissional schedule,
    ''' whichever branch ran. Non-Profissional schedules get the default status.
    ''' </summary>
    Public Function GetSummaryEventStatus(schedule As DTOHorarioDocenteConjunto, anoLectivo As Integer, Optional marcaSubstituicoes As Boolean = False) As EnsinoBasico.SumariosService.EventStatus
        Dim _profSrv As New ProfessorService
        Dim _profPresencaSrv As New EnsinoBasico.PresencasProfessor.PresencaService

        Dim eventStatus As New EnsinoBasico.SumariosService.EventStatus

        If schedule.ModalidadeDeEnsino <> ModalidadeDeEnsino.Profissional Then
            Return eventStatus
        End If

        If schedule.ECargo Then

            Dim sumariosSrv As New EnsinoBasico.SumariosService
            Dim dtoSum = sumariosSrv.Get_SumarioCargo(schedule.FK_Professor, schedule.FK_ActividadeNaoLectiva, schedule.FK_Turma, schedule.Dia, schedule.HoraInicio, schedule.FK_ProfessorActividadeNaoLectiva)

            ' Filled means a saved summary id above 0. IsFilledByAdmin is only ever raised for an
            ' unnumbered summary, and then copies IsFilled.
            eventStatus.IsFilled = dtoSum.PK_SumarioActividadeNaoLectiva > 0
            eventStatus.Id = dtoSum.PK_SumarioActividadeNaoLectiva

            If dtoSum.sumarioSemNumeracao Then eventStatus.IsFilledByAdmin = eventStatus.IsFilled

        ElseIf schedule.EApoio Then

            Dim apoioSrv As New DAL.ApoiosService

            ' Tries each support group in turn and stops at the first one with a filled summary; a
            ' group without a matching summary leaves the earlier values untouched.
            For Each grp In schedule.Grupos

                Dim lista = apoioSrv.DaListaSumariosAulasApoioIndividuais(schedule.FK_Professor, schedule.FK_Disciplina, grp, schedule.Dia, schedule.DataTermo, anoLectivo, False)

                ' A support summary belongs to this event when its recorded time of day lies
                ' between the schedule's start and end times, inclusive at both ends.
                Dim sumario = lista.FirstOrDefault(Function(x) x.DataSumario.TimeOfDay >= schedule.DataInicio.TimeOfDay AndAlso x.DataSumario.TimeOfDay <= schedule.DataTermo.TimeOfDay)
                If sumario Is Nothing Then Continue For

                eventStatus.IsFilled = sumario.Pk_SumarioApoio > 0

                If sumario.SemNumeracao Then eventStatus.IsFilledByAdmin = eventStatus.IsFilled

                eventStatus.Id = sumario.Pk_SumarioApoio

                If eventStatus.IsFilled Then Exit For

            Next

        Else ' TURMA



            ' Each OfertaTurno pair is passed as class (Item1) and shift (Item2); the first pair
            ' with an existing summary fills the status and ends the loop.
            For Each oft In schedule.OfertaTurno


                Dim dadosSumario = DaDadosSumarioExistente(schedule, oft.Item1, oft.Item2)

                If dadosSumario IsNot Nothing AndAlso dadosSumario.Pk_ProfessorSumario <> 0 Then

                    eventStatus.IsFilled = True

                    If dadosSumario.SumarioNaoNumerado Then eventStatus.IsFilledByAdmin = True

                    ' A summary with an addendum is flagged through IsFilledWithTask.
                    Dim temAdenda = AdendaConsultaService.SumarioComAdenda(dadosSumario.Pk_ProfessorSumario, 1)

                    If temAdenda Then eventStatus.IsFilledWithTask = True

                    eventStatus.Id = dadosSumario.Pk_ProfessorSumario

                    Exit For

                End If

            Next


        End If

        ' IsMissed is the negation of whether the teacher may still write the summary for this
        ' slot, using every key of the schedule.
        eventStatus.IsMissed = Not _profPresencaSrv.GetIfTeacherCanDoSummary(schedule.Dia, schedule.HoraInicio, schedule.HoraTermo, schedule.FK_Disciplina, schedule.NumeroTurno, schedule.FK_Turma, schedule.FK_GrupoOpcaoDisciplinar, schedule.FK_TipoDisciplina, schedule.FK_Professor, schedule.GrupoApoio, schedule.FK_ActividadeNaoLectiva, 1)

        Return eventStatus

    End Function

    ''' <summary>
    ''' Returns the summary that exactly matches day, discipline, class, start and end time,
    ''' accepting the whole-class shift 0 or the given shift. Sorting by shift and then save time,
    ''' both descending, picks a shift-specific summary first and, among equals, the most recently
    ''' saved.
    ''' </summary>
    Public Function Get_SumarioNormal(pkDisciplina As Integer, pkOfertaTurno As Integer, pkTurma As Integer, data As Date, horaInicio As String, horaTermo As String) As TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios

        ' Module order and shift number are read through the joined tables under the aliases
        ' NumModulo and NumTurno; both joins are left joins, so a summary with no module or shift
        ' is still returned.
        Dim Sumario As DataTable = DB.Select(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario,
                                             DAL.ProfessorSumario.Columns.Fk_Professor,
                                             DAL.ProfessorSumario.Columns.DataSumario,
                                             DAL.ProfessorSumario.Columns.Fk_TempoLectivo,
                                             DAL.ProfessorSumario.Columns.Fk_Turma,
                                             DAL.ProfessorSumario.Columns.Fk_OfertaTurno,
                                             DAL.ProfessorSumario.Columns.Fk_Disciplina,
                                             DAL.ProfessorSumario.Columns.NumeroSumario,
                                             DAL.ProfessorSumario.Columns.DescricaoSumario,
                                             DAL.ProfessorSumario.Columns.DataGravacao,
                                             DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo,
                                             DAL.ProfessorSumario.Columns.HoraInicio,
                                             DAL.ProfessorSumario.Columns.HoraFim,
                                             DAL.ProfessorSumario.Columns.SumarioAulasConjuntas,
                                             DAL.ProfessorSumario.Columns.TipoSumario,
                                             DAL.DistribuicaoModulo.OrdemColumn.QualifiedName & " NumModulo",
                                             DAL.OfertaTurno.NumeroColumn.QualifiedName & " NumTurno",
                                             DAL.ProfessorSumario.SumarioNaoNumeradoColumn.QualifiedName
                                             ).From(DAL.ProfessorSumario.Schema).
                                             LeftOuterJoin(DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, DAL.ProfessorSumario.Fk_DistribuicaoModuloColumn).
                                             LeftOuterJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.ProfessorSumario.Fk_OfertaTurnoColumn).
                                             Where(DAL.ProfessorSumario.Columns.DataSumario).IsEqualTo(data.Date).
                                             And(DAL.ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                                             And(DAL.ProfessorSumario.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                             And(DAL.ProfessorSumario.Columns.Fk_OfertaTurno).In(0, pkOfertaTurno).
                                             And(DAL.ProfessorSumario.Columns.HoraInicio).IsEqualTo(horaInicio).
                                             And(DAL.ProfessorSumario.Columns.HoraFim).IsEqualTo(horaTermo).
                                             OrderDesc(DAL.ProfessorSumario.Columns.Fk_OfertaTurno, DAL.ProfessorSumario.Columns.DataGravacao).
                                             ExecuteDataSet().Tables(0)

        ' With no match, a DTO with id 0 is returned that carries the requested class, shift,
        ' discipline and date, so callers can start a new summary from it.
        If Sumario.Rows.Count = 0 Then

            Return New GLOBAL_.DALDTOsProfissional.DTOSumarios(0, 0, data.Date, 0, pkTurma, pkOfertaTurno, pkDisciplina, 0, "", Nothing, 0, "", "", "", 0, False)

        Else

            With Sumario.Rows(0)

                ' Each column falls back to 0, an empty string, Date.MinValue or False when it is
                ' NULL.
                Return New GLOBAL_.DALDTOsProfissional.DTOSumarios(.Try(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_Professor, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.DataSumario, Date.MinValue),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_TempoLectivo, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_Turma, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_OfertaTurno, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_Disciplina, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.NumeroSumario, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.DescricaoSumario, ""),
                                                                   .Try(DAL.ProfessorSumario.Columns.DataGravacao, Date.MinValue),
                                                                   .Try(DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo, 0),
                                                                   .Try(DAL.ProfessorSumario.Columns.HoraInicio, ""),
                                                                   .Try(DAL.ProfessorSumario.Columns.HoraFim, ""),
                                                                   .Try(DAL.ProfessorSumario.Columns.SumarioAulasConjuntas, ""),
                                                                   .Try(DAL.ProfessorSumario.Columns.TipoSumario, 0),
                                                                   .Try("NumTurno", 0),
                                                                   .Try("NumModulo", 0),
                                                                   .Try("SumarioNaoNumerado", False)
                                                                   )
            End With

        End If

    End Function

    ''' <summary>
    ''' Deletes the summaries attached to one schedule event. Roles are left untouched. For support,
    ''' every grouped teacher's support summaries in the event's date range and time slot are
    ''' removed. For a class, each grouped teacher's summary for the day and slot is removed through
    ''' ApagaSumarioWeb, which receives the school year's period limits.
    ''' </summary>
    Public Sub ApagaSumariosDoEvento(schedule As DTOHorario, anoLectivo As Integer, userID As Integer, user As String, perfil As String, ip As String)

        If schedule.ModalidadeDeEnsino <> ModalidadeDeEnsino.Profissional Then Return

        If schedule.ECargo Then

        ElseIf schedule.EApoio Then

            Dim apoioSrv As New DAL.ApoiosService

            For Each grp In schedule.Agrupado

                ' The list covers DataInicio to DataTermo for the event's support group; only
                ' entries in the event's time slot are deleted.
                Dim sumarios = apoioSrv.DaListaSumariosAulasApoioIndividuais(grp.FK_Professor, schedule.FK_Disciplina, schedule.GrupoApoio, schedule.DataInicio, schedule.DataTermo, anoLectivo, False)

                For Each summary In sumarios.Where(Function(x) x.Fk_TempoLectivo = schedule.IDTempoLetivo)

                    Dim idSumarioApoio As Integer = summary.Pk_SumarioApoio

                    apoioSrv.ApagaSumarioApoioIndividual(idSumarioApoio, user, ip)

                Next

            Next


        Else ' TURMA

            Dim profSrv As New ProfessorService
            Dim profWersrv As New ProfessorWebServise
            Dim anoLectivoSrv As New AnoLectivoService
            ' Min and Max below need the period list to contain at least one date.
            Dim datasDoAno As List(Of Date) = anoLectivoSrv.GetDatasPeriodos(anoLectivo)

            For Each grp In schedule.Agrupado

                ' The summary id is resolved per grouped teacher and curricular offer for the
                ' event day and slot.
                Dim idSumarioProfessor As Integer = profSrv.DaIDSumarioProfessor(schedule.Dia.Date, grp.FK_Professor, grp.FK_OfertaProfessor, schedule.IDTempoLetivo)

                profWersrv.ApagaSumarioWeb(idSumarioProfessor, datasDoAno.Min, datasDoAno.Max, userID, "{0} ({1})".FormatWith(user, perfil), ip)

            Next

        End If


    End Sub

    ''' <summary>
    ''' Deletes every summary that repeats this event's weekly slot between dataInicio and
    ''' dataTermo. It returns at once for non-Profissional schedules or a reversed range. Class and
    ''' support events go to their own routines; for roles nothing is deleted. The log entry is
    ''' written for every case that passes the two guards, including roles.
    ''' </summary>
    Public Sub ApagaSumariosDoEventoEntreDatas(schedule As DTOHorario, anoLectivo As Integer, dataInicio As Date, dataTermo As Date, userID As Integer, user As String, perfil As String, ip As String)

        If schedule.ModalidadeDeEnsino <> ModalidadeDeEnsino.Profissional Then Return

        If dataTermo < dataInicio Then Return

        If schedule.ETurma Then

            ApagaSumariosDoEventoTurmaEntreDatas(schedule, anoLectivo, dataInicio, dataTermo, userID, user, perfil, ip)

        ElseIf schedule.EApoio Then

            ApagaSumariosDoEventoApoioEntreDatas(schedule, anoLectivo, dataInicio, dataTermo, userID, user, perfil, ip)

        ElseIf schedule.ECargo Then

        End If

        Dim logSrv As New EnsinoBasico.LogService(user, ip)

        ' The log key records the range as zero-padded day/month/year dates joined by "//".
        logSrv.SetLog("ApagaSumariosEntreDatas::" & dataInicio.To_ddmmyyyy_ZeroPadded & "//" & dataTermo.To_ddmmyyyy_ZeroPadded, schedule)

    End Sub

    ''' <summary>
    ''' Removes a class event's summaries in the date range, then everything that depends on them.
    ''' Matching summaries are archived with the acting user and IP, then their attachments, rows
    ''' and addenda are deleted in chunks. Summary numbering is recomputed for the school year.
    ''' Finally, student absences for the same slot on the affected dates are archived and deleted.
    ''' </summary>
    Private Sub ApagaSumariosDoEventoTurmaEntreDatas(schedule As DTOHorario, anoLectivo As Integer, dataInicio As Date, dataTermo As Date, userID As Integer, user As String, perfil As String, ip As String)

        Dim _utils As New GLOBAL_.UtilService

        Dim strSqlSum = DB.Select(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario,
                                  DAL.ProfessorSumario.Columns.Fk_Professor,
                                  DAL.ProfessorSumario.Columns.DataSumario,
                                  DAL.ProfessorSumario.Columns.Fk_TempoLectivo,
                                  DAL.ProfessorSumario.Columns.Fk_Turma,
                                  DAL.ProfessorSumario.Columns.Fk_OfertaTurno,
                                  DAL.ProfessorSumario.Columns.Fk_Disciplina,
                                  DAL.ProfessorSumario.Columns.NumeroSumario,
                                  DAL.ProfessorSumario.Columns.DescricaoSumario,
                                  DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo,
                                  DAL.ProfessorSumario.Columns.HoraInicio,
                                  DAL.ProfessorSumario.Columns.HoraFim).From(ProfessorSumario.Schema).BuildSqlStatement

        ' Whole-class summaries (shift 0) do not identify their curricular offer by shift, so the
        ' module join lets the offer be checked further down.
        If schedule.FK_OfertaTurno = 0 Then
            strSqlSum &= "INNER JOIN " & DAL.Tables.DistribuicaoModulo & " ON " & DAL.ProfessorSumario.Fk_DistribuicaoModuloColumn.QualifiedName & " = " & DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " "
        End If

        ' Besides shift, date range and exact start and end times, a summary must fall on the same
        ' weekday as the schedule's start date. DATEPART(dw) is applied to both sides, so the
        ' server's first-day-of-week setting cancels out.
        strSqlSum &= " WHERE " & String.Join(" AND ",
                                             {
                                             $"{ProfessorSumario.Columns.Fk_OfertaTurno} = @FK_OfertaTurno ",
                                             _utils.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@dataInicio", "@dataTermo"),
                                             String.Format("{0} = @HoraInicio ", DAL.ProfessorSumario.Columns.HoraInicio),
                                             String.Format("{0} = @HoraTermo ", DAL.ProfessorSumario.Columns.HoraFim),
                                             String.Format("{0} = DATEPART(dw, @DataInicioSchedule)", "DATEPART(dw, " & DAL.ProfessorSumario.Columns.DataSumario & ")")
                                             }
                                             )

        ' Limits whole-class summaries to this schedule's curricular offer; the id is written into
        ' the SQL as a number.
        If schedule.FK_OfertaTurno = 0 Then strSqlSum &= " AND (" & DAL.DistribuicaoModulo.Fk_OfertaCurricularColumn.QualifiedName & " = " & schedule.FK_OfertaCurricular & ") "

        Dim dtSum As DataTable = Q(1, strSqlSum, Parameter("FK_OfertaTurno", schedule.FK_OfertaTurno),
                                   Parameter("dataInicio", dataInicio.Date),
                                   Parameter("dataTermo", dataTermo.Date),
                                   Parameter("HoraInicio", schedule.HoraInicio),
                                   Parameter("HoraTermo", schedule.HoraTermo),
                                   Parameter("DataInicioSchedule", schedule.DataInicio.Date)
                                   )

        ' Nothing matched, so no archive, renumbering or absence work is done.
        If IsNothing(dtSum) OrElse dtSum.Rows.Count = 0 Then Return

        Dim summariesToDelete As New ProfessorSumarioApagadoCollection

        Dim summariesID As New List(Of Integer)

        Dim datas As New List(Of Date)

        ' Audit text for the SaveAll calls, built from user and IP.
        Dim buildBy As String = UtilService.BuildBySubSonic(user, ip, 50)

        Dim tipoUtilizador As String = "{0} ({1})".FormatWith(user, perfil)

        ' One archive record per summary, with the acting user id, the "user (profile)" text and
        ' the IP. The ids and dates are kept for the delete and absence steps.
        For Each row As DataRow In dtSum.Rows

            With row

                Dim summary As New ProfessorSumarioApagado
                summary.Fk_Sumario = .Try(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario, 0)
                summary.Fk_Professor = .Try(DAL.ProfessorSumario.Columns.Fk_Professor, 0)
                summary.DataSumario = .Try(DAL.ProfessorSumario.Columns.DataSumario, Date.MinValue)
                summary.Fk_TempoLectivo = .Try(DAL.ProfessorSumario.Columns.Fk_TempoLectivo, 0)
                summary.Fk_Turma = .Try(DAL.ProfessorSumario.Columns.Fk_Turma, 0)
                summary.Fk_OfertaTurno = .Try(DAL.ProfessorSumario.Columns.Fk_OfertaTurno, 0)
                summary.Fk_Disciplina = .Try(DAL.ProfessorSumario.Columns.Fk_Disciplina, 0)
                summary.NumeroSumario = .Try(DAL.ProfessorSumario.Columns.NumeroSumario, 0)
                summary.Descricao = .Try(DAL.ProfessorSumario.Columns.DescricaoSumario, "")
                summary.Fk_DistribuicaoModulo = .Try(DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo, 0)
                summary.HoraInicio = .Try(DAL.ProfessorSumario.Columns.HoraInicio, "")
                summary.HoraFim = .Try(DAL.ProfessorSumario.Columns.HoraFim, "")
                summary.Fk_Utilizador = userID
                summary.TipoUtilizador = tipoUtilizador
                summary.EnderecoIP = ip
                summariesToDelete.Add(summary)

                summariesID.Add(summary.Fk_Sumario)
                datas.Add(summary.DataSumario)
            End With


        Next

        ' The archive copies are saved before any delete, so each deleted summary already has its
        ' copy.
        summariesToDelete.SaveAll(buildBy)

        ' The IN lists are capped at 2000 ids per statement. Attachments live in the images
        ' database and are removed with their summaries, and addenda are removed last.
        For Each listIDsSumarios In _utils.GetSplittedList(summariesID, 2000)

            'DocumentosSumariosProfissional
            DALIMAGENS.DB.Delete.From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).In(listIDsSumarios).Execute()

            DB.Delete.From(DAL.ProfessorSumario.Schema).Where(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario).In(listIDsSumarios).Execute()

            SumariosAdendasService.DeleteAdenda(listIDsSumarios, 1, user, ip)

        Next

        Dim prosrv As New ProfessorService
        Dim anoLectivoSrv As New AnoLectivoService
        Dim datasPeriodo As List(Of Date) = anoLectivoSrv.GetDatasPeriodos(anoLectivo)

        ' Runs over the school year's period limits for this class, discipline and shift, after
        ' the deletions, so it sees only the remaining summaries.
        prosrv.GravaNumeracaoSumarios(datasPeriodo.Min, datasPeriodo.Max, 0, {schedule.FK_OfertaTurno}.ToList, schedule.FK_Disciplina, schedule.FK_Turma)

        ' Absences are looked up only for the students this teacher has in the class, discipline
        ' and shift; with no students the routine ends after the summary deletion.
        Dim alunos As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor) = prosrv.DaListaAlunosProfessor(schedule.FK_Professor, schedule.FK_Turma, schedule.FK_Disciplina, schedule.FK_OfertaTurno)

        If IsNothing(alunos) OrElse Not alunos.Any Then Return

        Dim dtTL As New DataTable

        Dim idsAlunos = alunos.Select(Function(x) x.IDLinhaMatricula).Distinct.ToList

        ' Loaded by id to get the slot's Tempo value, which absence entries are matched on.
        Dim anoLectivTempoLectivoTurma As New AnoLectivoTempoLectivoTurma(schedule.IDTempoLetivo)

        ' Absences are searched only on the dates of the deleted summaries, and only where the
        ' period number and the exact start and end hours equal this event's.
        For Each listDatas In _utils.GetSplittedList(datas.Distinct, 2000)

            dtTL.Merge(DB.Select(DAL.LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, DAL.LinhaMatriculaFaltum.Columns.DataFalta, DAL.TempoTipoFaltum.Columns.Pk_TempoTipoFalta, DAL.TempoTipoFaltum.Columns.Fk_TipoFalta, DAL.TempoTipoFaltum.Columns.Tempo, DAL.LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula, DAL.TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta, DAL.TempoTipoFaltum.Columns.HoraInicio, DAL.TempoTipoFaltum.Columns.HoraTermo).From(LinhaMatriculaFaltum.Schema) _
                     .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                   .Where(LinhaMatriculaFaltum.Columns.DataFalta).In(listDatas) _
                   .And(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula).In(idsAlunos) _
                   .And(TempoTipoFaltum.Columns.Tempo).IsEqualTo(anoLectivTempoLectivoTurma.Tempo) _
                   .And(TempoTipoFaltum.Columns.HoraInicio).IsEqualTo(schedule.HoraInicio) _
                   .And(TempoTipoFaltum.Columns.HoraTermo).IsEqualTo(schedule.HoraTermo).ExecuteDataSet().Tables(0))

        Next


        ' No matching absence, so nothing more to delete.
        If dtTL.Rows.Count = 0 Then Return

        Dim falta As New ApagouFaltaAlunoCollection

        ' Maps each absence header id to the ids of its per-period entries that are being deleted,
        ' so the headers can be checked afterwards.
        Dim TTApagados As New Dictionary(Of Integer, List(Of Integer))

        For Each lin As DataRow In dtTL.Rows
            Dim fAluno As New ApagouFaltaAluno(0)
            fAluno.Fk_LinhaMatriculaFalta = lin.Try(DAL.LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, 0)
            fAluno.Fk_TempoTipoFalta = lin.Try(DAL.TempoTipoFaltum.Columns.Pk_TempoTipoFalta, 0)
            fAluno.Fk_TipoFalta = lin.Try(DAL.TempoTipoFaltum.Columns.Fk_TipoFalta, 0)
            fAluno.Tempo = lin.Try(DAL.TempoTipoFaltum.Columns.Tempo, 0)
            fAluno.Fk_LinhaMatricula = lin.Try(DAL.LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula, 0)
            fAluno.DataFalta = lin.Try(DAL.LinhaMatriculaFaltum.Columns.DataFalta, Date.MinValue)
            fAluno.TipoPrograma = "ALUNOS: ApagaSumariosEntreDatas"
            ' A NULL justification is kept distinct from 0 by clearing the HasValue flag.
            If IsDBNull(lin(TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta)) Then
                fAluno.Fk_MotivoJustificacaoFaltaHasValue = False
                fAluno.Fk_MotivoJustificacaoFalta = 0
            Else
                fAluno.Fk_MotivoJustificacaoFalta = lin.Try(DAL.TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta, 0)
            End If
            fAluno.HoraInicio = lin.Try(DAL.TempoTipoFaltum.Columns.HoraInicio, "")
            fAluno.HoraTermo = lin.Try(DAL.TempoTipoFaltum.Columns.HoraTermo, "")
            falta.Add(fAluno)
            If Not TTApagados.ContainsKey(fAluno.Fk_LinhaMatriculaFalta) Then
                TTApagados(fAluno.Fk_LinhaMatriculaFalta) = New List(Of Integer)
            End If
            TTApagados(fAluno.Fk_LinhaMatriculaFalta).Add(fAluno.Fk_TempoTipoFalta)
        Next

        ' The archive of the student absences is saved before the rows are deleted.
        falta.SaveAll(buildBy)

        ' Period entries are deleted first, so the header check below sees which headers still
        ' have entries.
        For Each listIDsTempoTipoFalta In _utils.GetSplittedList(TTApagados.SelectMany(Function(x) x.Value).Distinct, 2000)

            DB.Delete.From(TempoTipoFaltum.Schema).Where(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).In(listIDsTempoTipoFalta).Execute()

        Next

        ' A header is deleted only when no period entry refers to it any more. Example: header 10
        ' with entries for periods 2 and 3, of which only period 2 was deleted here, stays; header
        ' 11 whose only entry was deleted is removed.
        For Each listIDsFaltasAluno In _utils.GetSplittedList(TTApagados.Keys.Distinct, 2000)

            DB.Delete.From(LinhaMatriculaFaltum.Schema).Where(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta).In(listIDsFaltasAluno).And(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
                .NotIn(
                DB.Select(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).From(TempoTipoFaltum.Schema).Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).In(listIDsFaltasAluno)
                ).Execute()

        Next

    End Sub

    ''' <summary>
    ''' Removes support-group summaries of this event between the dates. The group, slot id,
    ''' teacher, discipline and weekday of the schedule start must all match. Rows are archived with
    ''' the user and IP, then their student absences and the summaries themselves are deleted in
    ''' chunks. No renumbering is done here.
    ''' </summary>
    Private Sub ApagaSumariosDoEventoApoioEntreDatas(schedule As DTOHorario, anoLectivo As Integer, dataInicio As Date, dataTermo As Date, userID As Integer, user As String, perfil As String, ip As String)

        Dim _utils As New GLOBAL_.UtilService

        Dim strSqlSumApo = DB.Select(DAL.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual,
                                     DAL.SumarioApoioIndividual.Columns.DataSumario,
                                     DAL.SumarioApoioIndividual.Columns.DescricaoSumario,
                                     DAL.SumarioApoioIndividual.Columns.Fk_Disciplina,
                                     DAL.SumarioApoioIndividual.Columns.Fk_Professor,
                                     DAL.SumarioApoioIndividual.Columns.Fk_TempoLectivo,
                                     DAL.SumarioApoioIndividual.Columns.Grupo,
                                     DAL.SumarioApoioIndividual.Columns.DataGravacao,
                                     DAL.SumarioApoioIndividual.Columns.NumeroSumario
                                     ).From(SumarioApoioIndividual.Schema).BuildSqlStatement

        strSqlSumApo &= " WHERE " & String.Join(" AND ",
                                                {
                                                $"{SumarioApoioIndividual.Columns.Grupo} = @GrupoApoio ",
                                                _utils.SQLIsBetweenParam(SumarioApoioIndividual.Columns.DataSumario, "@dataInicio", "@dataTermo"),
                                                String.Format("{0} = @IDTempoLetivo ", DAL.SumarioApoioIndividual.Columns.Fk_TempoLectivo),
                                                String.Format("{0} = @FK_Professor ", DAL.SumarioApoioIndividual.Columns.Fk_Professor),
                                                String.Format("{0} = @FK_Disciplina ", DAL.SumarioApoioIndividual.Columns.Fk_Disciplina),
                                                String.Format("{0} = DATEPART(dw, @DataInicio) ", "DATEPART(dw, " & DAL.SumarioApoioIndividual.Columns.DataSumario & ")")
                                                }
                                                )

        Dim dtSum As DataTable = Q(1, strSqlSumApo,
                                   Parameter("GrupoApoio", schedule.GrupoApoio),
                                   Parameter("dataInicio", dataInicio.Date),
                                   Parameter("dataTermo", dataTermo.Date),
                                   Parameter("IDTempoLetivo", schedule.IDTempoLetivo),
                                   Parameter("FK_Professor", schedule.FK_Professor),
                                   Parameter("FK_Disciplina", schedule.FK_Disciplina),
                                   Parameter("DataInicio", schedule.DataInicio.Date))

        ' Nothing matched, so no archive or delete runs.
        If IsNothing(dtSum) OrElse dtSum.Rows.Count = 0 Then Return

        Dim summariesToDelete As New SumarioApoioApagadoCollection

        Dim summariesID As New List(Of Integer)()

        For Each row As DataRow In dtSum.Rows

            With row

                Dim summary As New SumarioApoioApagado
                summary.Fk_SumarioApoioIndiviudal = .Try(DAL.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0)
                summary.DataSumario = .Try(DAL.SumarioApoioIndividual.Columns.DataSumario, Date.MinValue)
                summary.DescricaoSumario = .Try(DAL.SumarioApoioIndividual.Columns.DescricaoSumario, "")
                summary.Fk_Disciplina = .Try(DAL.SumarioApoioIndividual.Columns.Fk_Disciplina, 0)
                summary.Fk_Professor = .Try(DAL.SumarioApoioIndividual.Columns.Fk_Professor, 0)
                summary.Fk_TempoLectivo = .Try(DAL.SumarioApoioIndividual.Columns.Fk_TempoLectivo, 0)
                summary.Grupo = .Try(DAL.SumarioApoioIndividual.Columns.Grupo, "")
                summary.DataGravacao = .Try(DAL.SumarioApoioIndividual.Columns.DataGravacao, Date.MinValue)
                summary.NumeroSumario = .Try(DAL.SumarioApoioIndividual.Columns.NumeroSumario, 0)

                summariesToDelete.Add(summary)

                summariesID.Add(summary.Fk_SumarioApoioIndiviudal)

            End With


        Next

        ' The archive is saved before the deletes below.
        summariesToDelete.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))

        ' Absence rows refer to the summary, so they are deleted before the summary rows in each
        ' chunk.
        For Each listIDsSumarios In _utils.GetSplittedList(summariesID, 2000)

            'SumarioFaltaApoioIndividual
            DB.Delete.From(DAL.SumarioFaltaApoioIndividual.Schema).Where(DAL.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).In(listIDsSumarios).Execute()


            'SumarioApoioIndividual
            DB.Delete.From(DAL.SumarioApoioIndividual.Schema).Where(DAL.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual).In(listIDsSumarios).Execute()

        Next

    End Sub

    ''' <summary>
    ''' Single-id form of the method below.
    ''' </summary>
    Public Sub AlteraMomentoDosSumariosNosEventos(idSumario As Integer, data As Date, fkTempoLectivo As Integer, userID As Integer, user As String, perfil As String, ip As String)

        AlteraMomentoDosSumariosNosEventos({idSumario}, data, fkTempoLectivo, userID, user, perfil, ip)

    End Sub

    ''' <summary>
    ''' Moves existing summaries to another date and time slot by saving each one again with the new
    ''' date, slot id and slot hours, and all other fields unchanged. An unknown slot aborts the
    ''' whole call, and unknown summary ids are skipped one by one.
    ''' </summary>
    Public Sub AlteraMomentoDosSumariosNosEventos(idSumarios As IEnumerable(Of Integer), data As Date, fkTempoLectivo As Integer, userID As Integer, user As String, perfil As String, ip As String)
        Dim srvProf As New ProfessorService

        Dim ps As ProfessorSumario

        Dim tempoLectivo As New AnoLectivoTempoLectivoTurma(fkTempoLectivo)
        If tempoLectivo.IsNew Then Return

        For Each idSumario In idSumarios
            ps = New ProfessorSumario(idSumario)
            If ps.IsNew Then Continue For

            Dim semNumeraco As Boolean = False
            ' A NULL unnumbered flag is treated as False.
            If ps.SumarioNaoNumeradoHasValue Then semNumeraco = ps.SumarioNaoNumerado
            srvProf.GavaSumarioProfessor(ps.Pk_ProfessorSumario, ps.Fk_Professor, data, fkTempoLectivo, ps.Fk_Turma, ps.Fk_OfertaTurno, ps.Fk_Disciplina, ps.Fk_DistribuicaoModulo, ps.NumeroSumario, ps.DescricaoSumario, tempoLectivo.HoraInicio, tempoLectivo.HoraTermo, ps.SumarioAulasConjuntas, ps.TipoSumario, userID, perfil, ip, False, ps.AulaComParteAssincrona, semNumeraco)

        Next


    End Sub


    ''' <summary>
    ''' Maps each shift id to its shift number for the curricular offer of the given module; the
    ''' first occurrence of a shift id is kept. An unknown module returns an empty dictionary.
    ''' </summary>
    Public Function GetListaOfertaTurnos(IDDistribuicaoModulo As Integer) As Dictionary(Of Integer, Integer)

        Dim ret As New Dictionary(Of Integer, Integer)

        Dim distribuicaoModulo As New DistribuicaoModulo(IDDistribuicaoModulo)

        If distribuicaoModulo.IsNew Then Return ret

        Dim turmasServ As New TurmaService
        Dim dt As DataTable = turmasServ.DaListaTurnosDisciplina(distribuicaoModulo.Fk_OfertaCurricular)

        For Each row As DataRow In dt.Rows

            Dim fkofertaTurno As Integer = row.Try("Pk_OfertaTurno", 0)
            Dim numTurno As Integer = row.Try("Numero", 0)

            If Not ret.ContainsKey(fkofertaTurno) Then
                ret.Add(fkofertaTurno, numTurno)
            End If

        Next


        Return ret

    End Function

    ''' <summary>
    ''' Loads the school's configuration record and delegates.
    ''' </summary>
    Public Shared Function VerificaDataValidadeSumario(data As Date,
                                                dataMinima As Date,
                                                dataMaxima As Date,
                                                pkTurma As Integer,
                                                pkDisciplina As Integer,
                                                edicao As Boolean,
                                                anoLectivo As Integer,
                                                pkEscola As Integer) _
                                          As ValidationResult

        Dim configuration As New Configuracao(Configuracao.Columns.Fk_Escola, pkEscola)

        Return VerificaDataValidadeSumario(data, dataMinima, dataMaxima, pkTurma, pkDisciplina, edicao, anoLectivo, configuration)

    End Function


    ''' <summary>
    ''' Reads the minute and day limits from the configuration; a missing, new or NULL setting
    ''' counts as 0, and both limits then stay at 0.
    ''' </summary>
    Public Shared Function VerificaDataValidadeSumario(data As Date,
                                                dataMinima As Date,
                                                dataMaxima As Date,
                                                pkTurma As Integer,
                                                pkDisciplina As Integer,
                                                edicao As Boolean,
                                                anoLectivo As Integer,
                                                Dados_app_Profissional As Configuracao) _
                                          As ValidationResult
        Dim ConfigLimiteMaximoMinutosSumarios As Integer = 0
        Dim ConfigLimiteMaximoDiasSumarios As Integer = 0
        If Not Dados_app_Profissional Is Nothing AndAlso Not Dados_app_Profissional.IsNew Then
            If Dados_app_Profissional.NumeroMaximoMinutosParaFazerSumarioHasValue Then
                ConfigLimiteMaximoMinutosSumarios = Dados_app_Profissional.NumeroMaximoMinutosParaFazerSumario
            End If
            If Dados_app_Profissional.NumeroMaximoDiasParaFazerSumarioHasValue Then
                ConfigLimiteMaximoDiasSumarios = Dados_app_Profissional.NumeroMaximoDiasParaFazerSumario
            End If
        End If
        Return VerificaDataValidadeSumario(data, dataMinima, dataMaxima, pkTurma, pkDisciplina, edicao, anoLectivo, ConfigLimiteMaximoMinutosSumarios, ConfigLimiteMaximoDiasSumarios)
    End Function

    ''' <summary>
    ''' Replaces the given date with the start date and time of the slot idTempo on that day (Item1
    ''' of the slot's start and end), then runs the date check.
    ''' </summary>
    Public Shared Function VerificaDataValidadeSumario(data As Date,
                                                       idTempo As Integer,
                                                dataMinima As Date,
                                                dataMaxima As Date,
                                                pkTurma As Integer,
                                                pkDisciplina As Integer,
                                                edicao As Boolean,
                                                anoLectivo As Integer,
                                                   ConfigLimiteMaximoMinutosSumarios As Integer,
                                                   ConfigLimiteMaximoDiasSumarios As Integer) _
                                          As ValidationResult
        Dim dataTempo As Date = GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaDatasInicioTermoDoTempoLectivo(data, idTempo).Item1
        Return VerificaDataValidadeSumario(dataTempo, dataMinima, dataMaxima, pkTurma, pkDisciplina, edicao, anoLectivo, ConfigLimiteMaximoMinutosSumarios, ConfigLimiteMaximoDiasSumarios)
    End Function

    ''' <summary>
    ''' First rejects a date, compared by date part only, outside dataMinima..dataMaxima. It then
    ''' builds a window starting at dataMinima and ending at the day after dataMaxima, lets a
    ''' scheduling helper adjust it, and accepts only if the current time falls inside. Example:
    ''' dataMaxima 10 March 00:00 gives 11 March 00:00, so all of 10 March is included before the
    ''' helpers run.
    ''' </summary>
    Public Shared Function VerificaDataValidadeSumario(data As Date,
                                                dataMinima As Date,
                                                dataMaxima As Date,
                                                pkTurma As Integer,
                                                pkDisciplina As Integer,
                                                edicao As Boolean,
                                                anoLectivo As Integer,
                                                ConfigLimiteMaximoMinutosSumarios As Integer,
                                                ConfigLimiteMaximoDiasSumarios As Integer) _
                                          As ValidationResult
        If Not Dates.IsBetween(data.Date, dataMinima.Date, dataMaxima.Date) Then Return ValidationResult.NotValidResult("Data inválida.")


        Dim dataMin As Date = dataMinima
        Dim dataMax As Date = dataMaxima.AddDays(1)

        Dim eventSrv As New HorariosService

        ' A positive class id uses the Profissional rules for normal summaries; otherwise the
        ' general schedule helper applies the configured minute and day limits, with its fourth
        ' argument depending on whether either limit is set.
        If pkTurma > 0 Then
            GLOBAL_.Profissional.ProfissionalHorariosService.GetDatasMinMaxParaFazerSumarioNormal(dataMin, dataMax, data, anoLectivo, edicao, pkTurma, pkDisciplina, False, False)
        Else
            eventSrv.UpdateDatasMinMaxParaFazerSumario(dataMin, dataMax, data, anoLectivo, If(ConfigLimiteMaximoDiasSumarios > 0 OrElse ConfigLimiteMaximoMinutosSumarios > 0, -1, 0), 0, True, ConfigLimiteMaximoMinutosSumarios, ConfigLimiteMaximoDiasSumarios, True)
        End If

        ' The window is tested against the current time, not against the lesson date.
        If Dates.IsBetween(Now, dataMin, dataMax) Then
            Return ValidationResult.ValidResult()
        Else
            ' Edits and creations get different messages; creation also separates a lesson still
            ' in the future from a window that has already closed.
            If edicao Then
                Return ValidationResult.NotValidResult(
                    String.Format("Este sumário pode ser editado de {0} a {1}.{2}Em caso de dúvida contacte o supervisor.",
              dataMin.To_ddmmyyyyhhmmss(),
              dataMax.To_ddmmyyyyhhmmss(),
                        vbNewLine
              ))
            Else

                ' The lesson is still ahead, so the message gives the full window in which the
                ' summary can be created.
                If data > Now Then
                    Return ValidationResult.NotValidResult(
                    String.Format("Este sumário pode ser criado desde {0} até {1}.",
                                                                       dataMin.To_ddmmyyyyhhmmss(),
                                                           dataMax.To_ddmmyyyyhhmmss()
                                              ))
                End If

                ' The window has passed, so the message gives the closing date and time.
                Return ValidationResult.NotValidResult(
                   String.Format("Este sumário podia ser criado até {0} pelas {1} horas.",
                                                                  dataMax.To_ddmmyyyy_ZeroPadded,
                                                           dataMax.ToShortTimeString
                                              ))

            End If

        End If

    End Function
    ''' <summary>
    ''' When the configuration lets course directors change summaries and the caller asks for that
    ''' check, a teacher who directs at least one class in the school year is accepted without the
    ''' date check; everyone else gets the normal slot-based check.
    ''' </summary>
    Public Shared Function VerificaDataValidadeSumarioParaDC(data As Date,
                                                             idTempo As Integer,
                                                dataMinima As Date,
                                                dataMaxima As Date,
                                                pkTurma As Integer,
                                                pkDisciplina As Integer,
                                                edicao As Boolean,
                                                anoLectivo As Integer,
                                                ConfigLimiteMaximoMinutosSumarios As Integer,
                                                ConfigLimiteMaximoDiasSumarios As Integer,
                                                ConfigSumariosDCPodeMexer As Boolean,
                                                VerificaSeDC As Boolean,
                                                fkProfessor As Integer) _
                                          As ValidationResult
        If ConfigSumariosDCPodeMexer AndAlso VerificaSeDC Then
            Dim TurmaDCServ As New TurmaWebService
            Dim ListaTurmas = TurmaDCServ.DaListaTurmasDirectorCursoNoAnoLectivo(anoLectivo, fkProfessor)
            If ListaTurmas.Any Then
                Return ValidationResult.ValidResult()
            End If
        End If
        Return VerificaDataValidadeSumario(data, idTempo, dataMinima, dataMaxima, pkTurma, pkDisciplina, edicao, anoLectivo, ConfigLimiteMaximoMinutosSumarios, ConfigLimiteMaximoDiasSumarios)
    End Function
    ''' <summary>
    ''' Marked obsolete as an error, so any call to it fails at compile time. A positive day limit,
    ''' unless only minutes are checked, accepts while the summary date plus the limit has not
    ''' passed; example: summary on 1 March with 3 days stays valid through 4 March. Otherwise a
    ''' positive minute limit accepts within that many minutes either side of the lesson start, and
    ''' with no limits every date passes.
    ''' </summary>
    <Obsolete("Esta função não têm em consideração os dias úteis. Usar a função ""VerificaDataValidadeSumarioParaDC"".", True)>
    Public Shared Function VerificaDataMinutosSumarioValidos(idProfessorUser As Integer, DataSumario As Date, IDTempoLetivo As Integer, VerificaSeDC As Boolean,
                                                                  SoVerificaMinutos As Boolean, anoLectivo As Integer,
                                                                  ConfigLimiteMaximoDiasSumarios As Integer, ConfigLimiteMaximoMinutosSumarios As Integer, ConfigSumariosDCPodeMexer As Boolean) As ValidationResult


        Dim MensagemFora As String = "Não é possível escrever o sumário por estar fora dos limites temporais permitidos."

        Dim DataEstaValida As Boolean = False

        If ConfigLimiteMaximoDiasSumarios > 0 And SoVerificaMinutos = False Then


            DataEstaValida = DateAdd(DateInterval.Day, CType(ConfigLimiteMaximoDiasSumarios, Double), DataSumario).Date >= Date.Now.Date
        Else

            If ConfigLimiteMaximoMinutosSumarios > 0 Then
                Dim SrvAnoLectivo As New AnoLectivoService
                Dim Tempo As List(Of String) = SrvAnoLectivo.DaHoraInicioFimTempoLectivo(IDTempoLetivo)
                ' The slot start is read as "hours:minutes", and the two parts are converted to
                ' Integer implicitly by the Date constructor.
                Dim partes() As String = Split(Tempo(0), ":")
                Dim DataHoraInicoAula As Date = New Date(DataSumario.Year, DataSumario.Month, DataSumario.Day, partes(0), partes(1), 0)
                Dim DataMinima As Date = DateAdd(DateInterval.Minute, -ConfigLimiteMaximoMinutosSumarios, DataHoraInicoAula)
                Dim DataMaxima As Date = DateAdd(DateInterval.Minute, ConfigLimiteMaximoMinutosSumarios, DataHoraInicoAula)
                DataEstaValida = Dates.IsBetween(Date.Now, DataMinima, DataMaxima)
            Else
                DataEstaValida = True

            End If

        End If



        If DataEstaValida Then
            Return ValidationResult.ValidResult()
        Else

            ' A course director is accepted only after the date check has failed, and only when
            ' the configuration allows it.
            If ConfigSumariosDCPodeMexer AndAlso VerificaSeDC Then
                Dim TurmaDCServ As New TurmaWebService
                Dim ListaTurmas = TurmaDCServ.DaListaTurmasDirectorCursoNoAnoLectivo(anoLectivo, idProfessorUser)
                If ListaTurmas.Count > 0 Then
                    Return ValidationResult.ValidResult()
                End If
            End If

            Return ValidationResult.NotValidResult(MensagemFora)
        End If

    End Function

    ''' <summary>
    ''' Returns every requested id mapped to whether it has at least one attachment. An empty input
    ''' returns an empty dictionary. Input ids must be distinct, because ToDictionary throws on a
    ''' duplicate key.
    ''' </summary>
    Public Shared Function VerificaSeSumariosTemAnexos(idsSumarios As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)

        Dim _utils As New GLOBAL_.UtilService

        If Not idsSumarios.HasItems Then Return New Dictionary(Of Integer, Boolean)

        'INIT
        Dim ret As Dictionary(Of Integer, Boolean) = idsSumarios.ToDictionary(Function(k) k, Function(v) False)

        Dim dTable As New DataTable

        ' Attachment ids are fetched in chunks of 2000 and merged into one table.
        For Each idsSumarioList In _utils.GetSplittedList(idsSumarios, 2000)

            dTable.Merge(DALIMAGENS.DB.Select(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).In(idsSumarioList).ExecuteDataSet.Tables(0))

        Next

        ' Only ids found in the attachments table turn True; all others keep the False set at the
        ' start.
        For Each idSumario In dTable.Distinct(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario)

            ret.Item(idSumario) = True

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Returns the summary ids that have attachments, distinct within each chunk of 2000 requested
    ''' ids.
    ''' </summary>
    Public Shared Function GetListaSumariosComAnexos(idsSumario As List(Of Integer)) As List(Of Integer)

        Dim ret As New List(Of Integer)

        Dim _utils As New GLOBAL_.UtilService

        For Each tmpSumList In _utils.GetSplittedList(idsSumario, 2000)

            Dim dTable As DataTable = DALIMAGENS.DB.Select(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).
                From(DALIMAGENS.DocumentosSumariosProfissional.Schema).
                Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).In(tmpSumList).
                ExecuteDataSet.Tables(0)

            Dim tmp = dTable.Distinct()

            If tmp.Any Then ret.AddRange(tmp)

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Checks the per-class minute limit for editing summaries and absences. A limit of 0 means no
    ''' limit. Otherwise a window around the current time is computed over working days only, and
    ''' the given date must fall inside it.
    ''' </summary>
    Public Shared Function VerificaPodeEditarFalta(data As Date, pkTurma As Integer, pkDisciplina As Integer, anoLectivo As Integer) As ValidationResult

        Dim dadosExtraServ As New DadosExtraTurmaProfissionalService

        Dim config As DataStructRegular.ConfigTurmaSumario = dadosExtraServ.Get(Of DataStructRegular.ConfigTurmaSumario)(pkTurma)

        Dim numMinutos As Integer = config.NumMinutosFaltas

        If numMinutos = 0 Then
            Return ValidationResult.ValidResult
        End If

        Dim dataMinima As Date = data
        Dim dataMaxima As Date = data

        Dim eventSrv As New HorariosService

        ' The window is centred on Now and reaches numMinutos back, passed as a negative offset.
        eventSrv.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(dataMinima, dataMaxima, Now, anoLectivo, (0 - numMinutos), 0, numMinutos, 0)
        Dim dataDentroDoPeriodoTotal As Boolean = Dates.IsBetween(data, dataMinima, dataMaxima)

        If Not dataDentroDoPeriodoTotal Then

            ' Limits above one day are reported in whole days. CInt rounds half to even, so 2880
            ' gives "2 dias.", 2160 (1.5 days) gives "2 dias.", and exactly 1440 is still shown as
            ' "1440 minutos.".
            Dim temDias As Boolean = numMinutos > 1440

            Dim msgMinutosDias As String = CStr(numMinutos) & " minutos."
            If temDias Then msgMinutosDias = CStr(CInt(numMinutos / 1440)) & " dias."

            Return ValidationResult.NotValidResult("Não pode editar sumários nem faltas cuja data de gravação diste mais de " & msgMinutosDias)

        End If

        Return ValidationResult.ValidResult

    End Function


    ''' <summary>
    ''' The IP is checked only when the class has a SUMARIOS configuration with external-IP
    ''' validation switched on; in every other case the result is valid.
    ''' </summary>
    Public Shared Function VerificaSeIPValido(pkTurma As Integer, ip As String, fkEscola As Integer) As ValidationResult

        Dim dadosExtraServ As New DadosExtraTurmaProfissionalService

        Dim temConfigGravacao As Boolean = dadosExtraServ.Exists(pkTurma, IDadosExtraTurmaService.Key.SUMARIOS)
        If Not temConfigGravacao Then Return ValidationResult.ValidResult

        Dim config As DataStructRegular.ConfigTurmaSumario = dadosExtraServ.Get(Of DataStructRegular.ConfigTurmaSumario)(pkTurma)

        If Not config.ValidaIpsExternos Then Return ValidationResult.ValidResult

        Dim gamaIPServ As New GLOBAL_.GamaIPService
        ' The allowed range belongs to the school given by fkEscola, not to the class.
        Dim temGamaPrevista As Boolean = gamaIPServ.VerificaIPDentroDaGamaPrevista(fkEscola, ip)

        If Not temGamaPrevista Then Return ValidationResult.NotValidResult("O IP não é válido para a alteração de sumários.")

        Return ValidationResult.ValidResult

    End Function

    ''' <summary>
    ''' Returns the distinct summary ids that share the given joint-lesson key.
    ''' </summary>
    Public Shared Function GetIdsSumariosAulasConjuntas(guidAulasConjuntas As String) As List(Of Integer)

        Dim ret As List(Of Integer) = DB.Select(
            DAL.ProfessorSumario.Columns.Pk_ProfessorSumario
        ).From(DAL.ProfessorSumario.Schema).Where(
            DAL.ProfessorSumario.Columns.SumarioAulasConjuntas
        ).IsEqualTo(guidAulasConjuntas).ExecuteDataSet.Tables(0).Distinct

        Return ret

    End Function


    ''' <summary>
    ''' Returns a summary's joint-lesson key together with all summary ids sharing it. A missing row
    ''' or empty key gives an empty key and a list holding only the given id, so callers always get
    ''' at least that summary back.
    ''' </summary>
    Public Shared Function GetIdsSumariosComKeyAulasConjuntas(idSumario As Integer) As Tuple(Of String, List(Of Integer))

        Dim guidAulasConjuntas As String = DB.Select(DAL.ProfessorSumario.Columns.SumarioAulasConjuntas).From(DAL.ProfessorSumario.Schema).Where(DAL.ProfessorSumario.Columns.Pk_ProfessorSumario).IsEqualTo(idSumario).ExecuteScalar(Of String)

        If String.IsNullOrWhiteSpace(guidAulasConjuntas) Then Return Tuple.Create("", {idSumario}.ToList)

        Return Tuple.Create(guidAulasConjuntas, GetIdsSumariosAulasConjuntas(guidAulasConjuntas))

    End Function

#End Region


End Class
End Namespace
