' Maintains the teaching-schedule (Horario) rows of a professor, class and discipline: it
' suspends, deletes, checks and replicates them, and clears events that have no summary attached.
' Most methods run a query with the same filter, then act on the primary keys it returns.
' Suspension negates Fk_Professor in place, and Check_IfScheduleIsBusy counts only rows with a
' positive professor, so suspended rows no longer occupy a slot. The clean-up routines go two
' ways: the weekday overloads walk every matching date in a range and call the single-day
' overloads, which compare each event with the summaries service and pass the unmatched ones to
' Del_Cell.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructRegular
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class HorariosService

#Region "REPLICAR HORÁRIO / SEMANAS IMPARES"

    ''' <summary>
    ''' Suspends a professor's events between two dates by negating Fk_Professor rather than
    ''' deleting the rows. For example, professor 42 becomes -42, so the professor's filters here
    ''' stop matching them. Only the date part of each bound is used, and the turno comes from
    ''' disciplina.Turno.
    ''' </summary>
    Public Sub Suspend_ProfActivity(pkProfessor As Int32, pkTurma As Integer, disciplina As DTODisciplinasTurma, dataInicio As DateTime, dataTermo As DateTime, user As String, ip As String)
        Dim gS As New TalroZo.GLOBAL_.UtilService
        ' The first query only collects the matching Pk_Horario values. The UPDATE that follows
        ' then targets exactly those keys through an IN list.
        Using dtHrs = SQL.Q(Ident, DB.Select.From(Horario.Schema).BuildSqlStatement & " WHERE " &
             Horario.Columns.Fk_Professor & " = @pkProfessor AND " &
             Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
             Horario.Columns.Fk_Turma & " = @pkTurma  AND " &
             Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar  AND " &
             Horario.Columns.NumeroTurno & " = @Turno  AND " &
             gS.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermo"),
         SQL.Parameter("pkProfessor", pkProfessor),
         SQL.Parameter("pkTurma", pkTurma),
         SQL.Parameter("pkDisciplina", disciplina.PK_Disciplina),
         SQL.Parameter("pkGrupoOpcaoDisciplinar", disciplina.FK_GrupoOpcaoDisciplinar),
         SQL.Parameter("Turno", disciplina.Turno),
         SQL.Parameter("dataInicio", dataInicio.Date),
         SQL.Parameter("dataTermo", dataTermo.Date))
            ' Negating in SQL makes this reversible by a second negation. A row already negative
            ' would flip back to positive if it were selected again.
            SQL.X(Ident, "UPDATE " & Tables.Horario & " SET " &
                          Horario.Columns.Fk_Professor & " = -" & Horario.Columns.Fk_Professor & ", " &
                          Horario.Columns.ModifiedBy & " = @modifiedBy" & ", " &
                          Horario.Columns.ModifiedOn & " = GETDATE()" &
                       " WHERE " & Horario.Columns.Pk_Horario & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(dtHrs.Distinct(Horario.Columns.Pk_Horario), ""),
                  SQL.Parameter("modifiedBy", UtilService.BuildBySubSonic(user, ip, 50)))
        End Using

    End Sub

    ''' <summary>
    ''' Deletes all events of the professor for this class, discipline, option group and turno that
    ''' came from the given application, with no date limit. The AppItem is stored as its integer
    ''' value in AplicacaoOrigem.
    ''' </summary>
    Public Sub Del_ProfActivity(app As AppItem, pkProfessor As Int32, pkTurma As Integer, idDisciplina As Integer, idGrupo As Int32, user As String, ip As String, numTurno As Int32)
        Dim lS As New LogService(user, ip)
        Dim gS As New TalroZo.GLOBAL_.UtilService
        Dim appId = CInt(app)
        Using dtHrs = SQL.Q(Ident, DB.Select.From(Horario.Schema).BuildSqlStatement & " WHERE " &
             Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
             Horario.Columns.Fk_Disciplina & " = @idDisciplina  AND " &
             Horario.Columns.Fk_Turma & " = @pkTurma  AND " &
             Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @idGrupo  AND " &
             Horario.Columns.NumeroTurno & " = @numTurno  AND " &
             Horario.Columns.AplicacaoOrigem & " = @aplicacao ",
         SQL.Parameter("pkProfessor", pkProfessor),
         SQL.Parameter("idDisciplina", idDisciplina),
         SQL.Parameter("pkTurma", pkTurma),
         SQL.Parameter("idGrupo", idGrupo),
         SQL.Parameter("numTurno", numTurno),
         SQL.Parameter("aplicacao", appId))
            ' The selected rows are passed to the log before the delete, while they still exist in
            ' the table.
            lS.SetLog("36B52572-ED05-4753-909A-C008214C5D5E", dtHrs)
            ' The delete targets the distinct keys from the query, not the filter itself, so it
            ' removes exactly the rows that were just logged.
            DB.Delete.From(Horario.Schema) _
            .Where(Horario.Columns.Pk_Horario).In(dtHrs.Distinct(Horario.Columns.Pk_Horario)).Execute()
        End Using
    End Sub
    ''' <summary>
    ''' Convenience overload that takes the discipline and option group from the DTO. Unlike
    ''' Suspend_ProfActivity, the turno still comes from the explicit numTurno argument.
    ''' </summary>
    Public Sub Del_ProfActivity(app As AppItem, pkProfessor As Int32, pkTurma As Integer, disciplina As DTODisciplinasTurma, user As String, ip As String, numTurno As Int32)
        Del_ProfActivity(app, pkProfessor, pkTurma, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar, user, ip, numTurno)
    End Sub

    ''' <summary>
    ''' Date-bounded variant of Del_ProfActivity: same log-then-delete order, but it adds a Dia
    ''' range and does not filter by originating application.
    ''' </summary>
    Public Sub Del_ProfActivityBetweenDates(pkProfessor As Int32, pkTurma As Integer, disciplina As DTODisciplinasTurma, dataInicio As DateTime, dataTermo As DateTime, user As String, ip As String, numTurno As Int32)
        Dim lS As New LogService(user, ip)
        Dim gS As New TalroZo.GLOBAL_.UtilService
        Using dtHrs = SQL.Q(Ident, DB.Select.From(Horario.Schema).BuildSqlStatement & " WHERE " &
             Horario.Columns.Fk_Professor & " = @pkProfessor AND " &
             Horario.Columns.Fk_Disciplina & " = @PkDisciplina  AND " &
             Horario.Columns.Fk_Turma & " = @pkTurma  AND " &
             Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @FkGrupoOpcaoDisciplinar  AND " &
             Horario.Columns.NumeroTurno & " = @numTurno  AND " &
             gS.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermo"),
         SQL.Parameter("pkProfessor", pkProfessor),
         SQL.Parameter("PkDisciplina", disciplina.PK_Disciplina),
         SQL.Parameter("pkTurma", pkTurma),
         SQL.Parameter("FkGrupoOpcaoDisciplinar", disciplina.FK_GrupoOpcaoDisciplinar),
         SQL.Parameter("numTurno", numTurno),
         SQL.Parameter("dataInicio", dataInicio.Date),
         SQL.Parameter("dataTermo", dataTermo.Date))
            lS.SetLog("36B52572-ED05-4753-909A-C008214C5D5E", dtHrs)
            DB.Delete.From(Horario.Schema) _
            .Where(Horario.Columns.Pk_Horario).In(dtHrs.Distinct(Horario.Columns.Pk_Horario)).Execute()
        End Using
    End Sub

    ''' <summary>
    ''' True when at least one event exists strictly after the given day for this professor, class,
    ''' discipline and group. Turno is not part of the filter, so events in any turno count.
    ''' </summary>
    Public Function Check_IfProfHasActivitiesAfter(data As DateTime, pkProf As Integer, pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer) As Boolean

        Dim gS As New TalroZo.GLOBAL_.UtilService

        ' Only the key column is selected because the result is used solely for its row count.
        Using dt = SQL.Q(Ident, DB.Select(Horario.Columns.Pk_Horario).From(Horario.Schema).BuildSqlStatement & " WHERE " &
                    gS.SQLDateGreater(Horario.Columns.Dia, "@data") & " AND " &
                    Horario.Columns.Fk_Professor & " = @pkProf  AND " &
                    Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
                    Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar  AND " &
                    Horario.Columns.Fk_Turma & " = @pkTurma ",
                    SQL.Parameter("data", data.Date),
                    SQL.Parameter("pkProf", pkProf),
                    SQL.Parameter("pkDisciplina", pkDisciplina),
                    SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar),
                    SQL.Parameter("pkTurma", pkTurma)
                    )

            Return dt.Rows.Count > 0
        End Using

    End Function


    ''' <summary>
    ''' True when a slot identical in every field already holds a real professor. Start and end
    ''' times are compared as exact strings, so overlapping but different intervals do not count as
    ''' busy.
    ''' </summary>
    Public Function Check_IfScheduleIsBusy(dia As DateTime, horainicio As String, horatermo As String, grupoapoio As String, fkActividadeNaoLectiva As Integer, fkDisciplina As Integer,
                                      fkGrupoOpcaoDisciplinar As Integer, fkTipoDisciplina As Integer, fkTurma As Integer, turno As Integer) As Boolean
        Dim utilService As New TalroZo.GLOBAL_.UtilService

        ' ISNULL maps NULL text columns to '' and NULL keys to 0, so callers pass '' or 0 for an
        ' absent value and still match rows that store NULL.
        Using dt = SQL.Q(Ident, DB.Select.From(Horario.Schema).BuildSqlStatement & " WHERE " &
                           utilService.SQLDateEqual(Horario.Columns.Dia, "@dia") & " AND " &
                           "ISNULL(" & Horario.Columns.HoraInicio & ", '') = @horainicio " & " AND " &
                           "ISNULL(" & Horario.Columns.HoraTermo & ", '') = @horatermo " & " AND " &
                           "ISNULL(" & Horario.Columns.GrupoApoio & ", '') = @grupoapoio " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) = @fkActividadeNaoLectiva " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_Disciplina & ", 0) = @fkDisciplina " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) = @fkGrupoOpcaoDisciplinar " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_TipoDisciplina & ", 0) = @fkTipoDisciplina " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_Turma & ", 0) = @fkTurma " & " AND " &
                           "ISNULL(" & Horario.Columns.NumeroTurno & ", 0) = @turno " & " AND " &
                           "ISNULL(" & Horario.Columns.Fk_Professor & ", 0) > 0 ",
         SQL.Parameter("dia", dia.Date),
         SQL.Parameter("horainicio", horainicio),
         SQL.Parameter("horatermo", horatermo),
         SQL.Parameter("grupoapoio", grupoapoio),
         SQL.Parameter("fkActividadeNaoLectiva", fkActividadeNaoLectiva),
         SQL.Parameter("fkDisciplina", fkDisciplina),
         SQL.Parameter("fkGrupoOpcaoDisciplinar", fkGrupoOpcaoDisciplinar),
         SQL.Parameter("fkTipoDisciplina", fkTipoDisciplina),
         SQL.Parameter("fkTurma", fkTurma),
         SQL.Parameter("turno", turno)
                     )
            Return dt.Rows.Count > 0
        End Using
    End Function

    ''' <summary>
    ''' Decides whether a class event can be changed without orphaning a summary. When the class
    ''' does not restrict summaries to the schedule, it answers True at once without looking up any
    ''' summary.
    ''' </summary>
    Public Function Check_IfClassScheduleEventIsFree(scheduleID As Int32) As Boolean
        Dim Sumarioservice As New SumariosService
        Dim dadosTurmaService As New DadosExtraTurmaService

        Dim horario = New DALIDENT.Horario(scheduleID)
        Dim turmaConfig = dadosTurmaService.Get(Of ConfigTurmaSumario)(horario.Fk_Turma)

        If turmaConfig.SumarioRestritoAoHorario = False Then Return True

        ' A non-empty GrupoApoio marks an individual-support event. It is free only when no
        ' support summary exists for that professor, discipline, group, day and start time (key
        ' 0).
        If horario.GrupoApoio <> "" Then
            Dim data = Sumarioservice.Get_SumarioApoioIndividual(horario.Fk_Professor, horario.Fk_Disciplina, horario.GrupoApoio, horario.Dia, horario.HoraInicio)
            Return data.Pk_SumarioApoio = 0
        Else

            ' A regular lesson's summary is keyed by the offer-turn, so that key is resolved from
            ' class, discipline and turno first. The event is free unless this professor appears
            ' among the summary's professors.
            Dim servTurma = New TurmaService
            Dim pKOfertaTurno = servTurma.Get_PKOfertaTurno(horario.Fk_Turma, horario.Fk_Disciplina, horario.NumeroTurno)
            Dim data = Sumarioservice.Get_SumarioNormal(horario.Fk_Disciplina, pKOfertaTurno, horario.Fk_Turma, horario.Dia, horario.HoraInicio, horario.HoraTermo)
            Return Not data.FKs_Professor.Contains(horario.Fk_Professor)

        End If
    End Function

    ''' <summary>
    ''' Same question for non-teaching-activity events. An event with no non-teaching activity
    ''' returns True immediately, and so does one whose governing setting does not restrict
    ''' summaries to the schedule.
    ''' </summary>
    Public Function Check_IfProfScheduleEventIsFree(scheduleID As Int32, schoolID As Int32) As Boolean
        Dim horario = New DALIDENT.Horario(scheduleID)
        If horario.Fk_ActividadeNaoLectiva = 0 Then Return True 'Só caga não lectiva
        'se é cargo de turma e a turma não restringe a criação
        '  de sumários ao horário, podemos apagar sem qualquer problema
        If (horario.Fk_Turma = 0) Then
            'cargo da escola
            Dim service2 As New GLOBAL_.EscolaService
            Dim blockedfromDeleting As Boolean = service2.GetIfEnchargesSummarysAreBlockedToSchedule(schoolID)
            If Not blockedfromDeleting Then Return True
        Else
            'cargo da turma
            Dim dadosTurmaService = DadosExtraTurmaFactory.GetService(horario.AplicacaoOrigem)
            Dim turmaConfig = dadosTurmaService.Get(Of ConfigTurmaSumario)(horario.Fk_Turma)
            If Not turmaConfig.SumarioNaoLectivoRestritoAoHorario Then Return True
        End If

        ' Reached only when restriction applies: the event is free only if no position summary
        ' matches professor, activity, class, day, start time and professor-activity link.
        Dim Sumarioservice As New SumariosService
        Dim datacontainer = Sumarioservice.Get_SumarioCargo(horario.Fk_Professor, horario.Fk_ActividadeNaoLectiva, horario.Fk_Turma, horario.Dia, horario.HoraInicio, horario.Fk_ProfessorActividadeNaoLectiva)
        Return datacontainer.PK_SumarioActividadeNaoLectiva = 0
    End Function



    ''' <summary>
    ''' Returns the distinct professors booked on a class, discipline, day and start time. A bout of
    ''' 0 drops the turno condition so every turno matches, although the parameter is still
    ''' supplied.
    ''' </summary>
    Public Function GetProfsOnEvent(classID As Int32, discplineID As Int32, bout As Int32, day As Date, hour As String, groupID As Int32, disciplinteTypeID As Integer) As List(Of Integer)
        Dim utilService As New TalroZo.GLOBAL_.UtilService
        Using dt = SQL.Q(Ident, DB.Select(Horario.Columns.Fk_Professor).From(Horario.Schema).BuildSqlStatement & " WHERE " &
                              utilService.SQLDateEqual(Horario.Columns.Dia, "@day") & " AND " &
                              Horario.Columns.HoraInicio & " = @hour AND " &
                              Horario.Columns.Fk_Turma & " = @classID  AND " &
                              Horario.Columns.Fk_Disciplina & " = @discplineID " &
                              If(bout = 0, "", " AND " & Horario.Columns.NumeroTurno & " = @bout ") &
                             " AND ISNULL(" & Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) = @groupID " & " AND " &
                                  "ISNULL(" & Horario.Columns.Fk_TipoDisciplina & ", 0) = @disciplinteTypeID ",
                                    SQL.Parameter("day", day.Date),
                                    SQL.Parameter("hour", hour),
                                    SQL.Parameter("classID", classID),
                                    SQL.Parameter("discplineID", discplineID),
                                    SQL.Parameter("bout", bout),
                                    SQL.Parameter("groupID", groupID),
                                    SQL.Parameter("disciplinteTypeID", disciplinteTypeID)
                                    )
            Return dt.Distinct(Horario.Columns.Fk_Professor)
        End Using
    End Function
    ''' <summary>
    ''' Função que apaga os eventos da turma sem sumários no dia indicado.
    ''' </summary>
    ''' <param name="pkTurma"></param>
    ''' <param name="dia"></param>
    Public Sub ApagarEventosDaTurmaSemSumarios(pkTurma As Int32, dia As Date, user As String, ip As String, modalidade As ModalidadeDeEnsino)
        Dim serv As New SumariosService
        ' Start and end are both the given day, so only that date's lessons are considered.
        Dim aulas = Get_HorarioTurma(pkTurma, dia, dia, modalidade)

        Dim sums = serv.ListarQuemOcupaEQuandoOsSumariosDaTurmaDoDia(pkTurma, dia)

        For Each item In aulas
            Dim sumExistentes = sums.Exists(Function(x) x.HoraInicio = item.HoraInicio)

            If sumExistentes Then
                ' Do Nothing
            Else
                Del_Cell(item.PK_Horario, ip, user)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Runs the single-day clean-up on every date in the class's range that falls on the given
    ''' weekday.
    ''' </summary>
    Public Sub ApagarEventosDaTurmaSemSumarios(pkTurma As Int32, diaDaSemana As DayOfWeek, user As String, ip As String, modalidade As ModalidadeDeEnsino)
        Dim startDate As Date = Nothing
        Dim endDate As Date = Nothing

        ' Regular classes take the range from periods 1 and 3 of their school year. EFA classes
        ' use their own start and end. For any other modality both dates keep their default value,
        ' so the loop covers a single day.
        If modalidade = ModalidadeDeEnsino.Regular Then
            Dim anoLectivoService = New AnoLectivoService()
            Dim turma = New DALENSINOBASICO.Turma(pkTurma)

            ' Obter datas do ano lectivo
            Dim datas = anoLectivoService.DaDataMinimaMaximaPeriodos(New Integer() {1, 3}, turma.AnoLectivo, False, pkTurma)

            startDate = datas.Min()
            endDate = datas.Max()
        End If

        If modalidade = ModalidadeDeEnsino.EFA Then
            Dim turma = GalmelioDal.DataAcessFactorys.EFAFactory.GetTurmaById(pkTurma)
            startDate = turma.Inicio
            endDate = turma.Fim
        End If


        ' The difference is in whole days and the loop includes both ends. For example, a Monday
        ' start and the following Friday end give a count of 4, so indices 0 to 4 visit five
        ' dates.
        Dim count As Long = DateDiff(DateInterval.Day, startDate, endDate)
        For index As Long = 0 To count Step 1
            Dim dateTemp = startDate.AddDays(index)

            ' Non-matching weekdays are skipped rather than stepping by seven, so the start date
            ' need not fall on the target weekday.
            If dateTemp.DayOfWeek <> diaDaSemana Then Continue For

            ApagarEventosDaTurmaSemSumarios(pkTurma, dateTemp, user, ip, modalidade)

        Next
    End Sub

    ''' <summary>
    ''' Clears one day's class and student-discipline events for the professor that have no normal
    ''' summary naming them. Events of any other kind are skipped, not deleted.
    ''' </summary>
    Public Sub ApagarEventosDoProfessorSemSumariosArtistico(pkProfessor As Int32, dia As Date, user As String, ip As String)
        Dim Sumaserv As New Sumariosservice

        For Each horario In Get_HorarioDocente(pkProfessor, dia, dia)
            If Not horario.ETurma() AndAlso Not horario.EDisciplinaAlunos() Then Continue For
            Dim dto = Sumaserv.Get_SumarioNormal(horario.FK_Disciplina, horario.FK_OfertaTurno, horario.FK_Turma, horario.Dia, horario.HoraInicio, horario.HoraTermo)

            'Se pertence a turma para não apagar
            If dto.FKs_Professor.Concat(New Integer() {dto.FK_Professor}).Any(Function(x) x = pkProfessor) Then Continue For

            Del_Cell(horario.PK_Horario, ip, user)
        Next
    End Sub

    ''' <summary>
    ''' Weekday form: repeats the artistic single-day clean-up over periods 1 to 3 of the school
    ''' year.
    ''' </summary>
    Public Sub ApagarEventosDoProfessorSemSumariosArtistico(pkProfessor As Int32, anoLectivo As Int32, diaDaSemana As DayOfWeek, user As String, ip As String)
        ApagarEventosDoProfessorSemSumariosImplementation(pkProfessor, anoLectivo, diaDaSemana, user, ip, True)
    End Sub

    ''' <summary>
    ''' Limpa eventos de um prof que não tenham sumário nessa data - apenas eventos lectivos e apoio.
    ''' </summary>
    ''' <param name="pkProfessor"></param>
    ''' <param name="dia"></param>
    ''' <remarks></remarks>
    Public Sub ApagarEventosDoProfessorSemSumarios(pkProfessor As Int32, dia As Date, user As String, ip As String)
        Dim serv As New SumariosService
        For Each horario In Get_HorarioDocenteCargosOuApoios(pkProfessor, dia, dia)
            'pode ser cargo
            Dim dto = serv.Get_SumarioCargo(pkProfessor, horario.FK_ActividadeNaoLectiva, horario.FK_Turma, horario.Dia, horario.HoraInicio, horario.FK_ProfessorActividadeNaoLectiva)
            If dto.PK_SumarioActividadeNaoLectiva > 0 Then Continue For

            ' Ou é apoio individual
            Dim dtoApoio = serv.Get_SumarioApoioIndividual(pkProfessor, horario.FK_Disciplina, horario.GrupoApoio, horario.Dia, horario.HoraInicio)
            If dtoApoio.Pk_SumarioApoio > 0 Then Continue For

            Del_Cell(horario.PK_Horario, ip, user)
        Next
    End Sub

    ''' <summary>
    ''' Weekday form of the position and support clean-up, sharing the date walk with the artistic
    ''' variant.
    ''' </summary>
    Public Sub ApagarEventosDoProfessorSemSumarios(pkProfessor As Int32, anoLectivo As Int32, diaDaSemana As DayOfWeek, user As String, ip As String)
        ApagarEventosDoProfessorSemSumariosImplementation(pkProfessor, anoLectivo, diaDaSemana, user, ip, False)
    End Sub

    ''' <summary>
    ''' Common date walk for both professor clean-ups. isArtistico chooses which single-day overload
    ''' runs on each matching date.
    ''' </summary>
    Private Sub ApagarEventosDoProfessorSemSumariosImplementation(pkProfessor As Int32, anoLectivo As Int32, diaDaSemana As DayOfWeek, user As String, ip As String, isArtistico As Boolean)
        Dim anoService = New AnoLectivoService()

        ' The range is the earliest to the latest date of periods 1 and 3 in the given school
        ' year.
        Dim datas = anoService.DaDataMinimaMaximaPeriodos(New Integer() {1, 3}, anoLectivo)

        Dim startDate = datas.Min()
        Dim endDate = datas.Max()


        Dim count As Long = DateDiff(DateInterval.Day, startDate, endDate)
        For index As Long = 0 To count Step 1
            Dim dateTemp = startDate.AddDays(index)

            If dateTemp.DayOfWeek <> diaDaSemana Then Continue For

            If isArtistico Then
                ApagarEventosDoProfessorSemSumariosArtistico(pkProfessor, dateTemp, user, ip)
            Else
                ApagarEventosDoProfessorSemSumarios(pkProfessor, dateTemp, user, ip)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Gives the professor a copy of every lesson slot that other professors hold for this class,
    ''' discipline, group, type and turno, in one INSERT…SELECT. Non-teaching activities and support
    ''' groups are excluded by requiring activity 0 and an empty GrupoApoio.
    ''' </summary>
    Public Sub GravarReplicaDeEventosNaTurmaParaOProfessor(pkProfessor As Int32, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Int32, turno As Int32, anoLectivo As Int32, pkTurma As Integer, user As String, ip As String)
        Dim campos = {
            Horario.Columns.Dia,
            Horario.Columns.HoraInicio,
            Horario.Columns.HoraTermo,
            Horario.Columns.Fk_Disciplina,
            Horario.Columns.Fk_GrupoOpcaoDisciplinar,
            Horario.Columns.Fk_TipoDisciplina,
            Horario.Columns.NumeroTurno,
            Horario.Columns.Fk_Turma,
            Horario.Columns.Fk_Sala,
            Horario.Columns.Fk_ActividadeNaoLectiva,
            Horario.Columns.GrupoApoio
           }

        ' DISTINCT over the copied columns collapses slots shared by several professors. For
        ' example, two co-teachers on the same slot produce one new row. The professor key is
        ' written into the SELECT as a literal, and the audit fields are set from the user/ip
        ' stamp and GETDATE().
        SQL.X(Ident, "INSERT INTO " & Tables.Horario & "(" & String.Join(", ", campos) & ", " & String.Join(", ", {Horario.Columns.Fk_Professor, Horario.Columns.CreatedBy, Horario.Columns.CreatedOn}) & ")" &
                        " SELECT DISTINCT " & String.Join(", ", campos) & ", " & pkProfessor & ", @createdBy, GETDATE()" &
                       " FROM " & Tables.Horario &
                       " WHERE " & Horario.Columns.Fk_Professor & " <> @pkProfessor " &
                         " AND " & " " & Horario.Columns.Fk_Disciplina & " = @pkDisciplina " &
                         " AND " & Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar " &
                         " AND " & Horario.Columns.NumeroTurno & " = @turno " &
                         " AND " & Horario.Columns.Fk_TipoDisciplina & " = @pkTipoDisciplina " &
                         " AND " & Horario.Columns.Fk_Turma & " = @pkTurma " &
                         " AND " & Horario.Columns.Fk_ActividadeNaoLectiva & " = 0 AND " & Horario.Columns.GrupoApoio & " = ''",
                         SQL.Parameter("pkProfessor", pkProfessor),
                         SQL.Parameter("pkDisciplina", pkDisciplina),
                         SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar),
                         SQL.Parameter("turno", turno),
                         SQL.Parameter("pkTipoDisciplina", pkTipoDisciplina),
                         SQL.Parameter("pkTurma", pkTurma),
                         SQL.Parameter("createdBy", UtilService.BuildBySubSonic(user, ip, 50)))
    End Sub

    ''' <summary>
    ''' The second Obsolete argument is True, so any call to this method fails to compile, and the
    ''' body is empty.
    ''' </summary>
    <Obsolete("Usar TalroZoHorarios.CopiaHorarioService.CopiarHorarioTurma", True)>
    Public Sub GravarSemanaActualDaTurmaComoMatrizParaOIntervaloEstipulado(umDiaDaSemanaMatriz As Date, inicio As Date, termo As Date, pkTurma As Int32, semanasAlternadas As Boolean, anoLectivo As Int32, user As String, ip As String, app As AppItem)

    End Sub


#End Region

End Class

End Namespace
