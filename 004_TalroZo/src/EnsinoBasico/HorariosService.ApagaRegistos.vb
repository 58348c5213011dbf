' Removes and inspects schedule rows (Horario) in the Alunos database, and keeps the summaries
' tied to schedule events consistent. Several methods find rows with a parameterized query and
' then delete each one through Del_Cell, passing ip before user. The "coincide" methods compare
' each given PK's start time, end time and weekday against candidate rows in memory. Their
' alternating-week variants walk the range day by day and call them once per selected day. The
' summary helpers all classify an event the same way: non-teaching activity first, then support
' group, otherwise a normal lesson. The ApagarXDoProf methods log first and then delete with one
' bulk statement, bypassing Del_Cell.
Imports System.Data.SqlClient

Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports System.Web
Imports HorarioTable = InovarDal.DALIDENT.Horario

Namespace EnsinoBasico

  Partial Public Class HorariosService

#Region "Apaga registos por data / actividade/grupo/..."

    ''' <summary>
    ''' Deletes every row dated on data's calendar day that has no class (NULL or 0) and has a
    ''' positive non-teaching activity key. Each row goes through Del_Cell. A row whose PK cannot be
    ''' read is passed as 0 by DataRows.Try.
    ''' </summary>
    Public Sub ApagarHorarioDoDiaDeActividadesNaoLectivasSemTurma(ByVal data As Date, ByVal user As String, ByVal ip As String)
      ' The query returns only the key, aliased as PK, which is the column name DataRows.Try reads
      ' below.
      Using dt As DataTable = SQL.Q(
        BdItem.Alunos,
        InovarDal.DALIDENT.DB.Select(HorarioTable.Columns.Pk_Horario & " PK").From(HorarioTable.Schema).BuildSqlStatement & _
          " WHERE " & HorarioTable.Columns.Dia & " = @data " & _
          " AND ISNULL(" & HorarioTable.Columns.Fk_Turma & ", 0) = 0" & _
          " AND ISNULL(" & HorarioTable.Columns.Fk_ActividadeNaoLectiva & ", 0) > 0",
        SQL.Parameter("data", data.Date))
        For Each dr As DataRow In dt.Rows
          Me.Del_Cell(DataRows.Try(dr, "PK", 0), ip, user)
        Next
      End Using
    End Sub

    ''' <summary>
    ''' Deletes every row on data's calendar day whose support group is non-empty, whatever its
    ''' class or activity. Each row goes through Del_Cell.
    ''' </summary>
    Public Sub ApagarHorarioDoDiaDeApoiosIndividuais(ByVal data As Date, ByVal user As String, ByVal ip As String)
      Using dt As DataTable = SQL.Q(
        BdItem.Alunos,
        InovarDal.DALIDENT.DB.Select(HorarioTable.Columns.Pk_Horario & " PK").From(HorarioTable.Schema).BuildSqlStatement & _
          " WHERE " & HorarioTable.Columns.Dia & " = @data " & _
          " AND ISNULL(" & HorarioTable.Columns.GrupoApoio & ", '') <> ''",
        SQL.Parameter("data", data.Date))

        For Each dr As DataRow In dt.Rows
          Me.Del_Cell(DataRows.Try(dr, "PK", 0), ip, user)
        Next
      End Using
    End Sub

    ''' <summary>
    ''' Deletes the day's individual-lesson rows: no class, no non-teaching activity, a positive
    ''' student/discipline/professor key and a non-empty ListaTurmas.
    ''' </summary>
    Public Sub ApagarHorarioDoDiaDeAulasIndividuais(ByVal data As Date, ByVal user As String, ByVal ip As String)
      ' Fk_Turma and Fk_ActividadeNaoLectiva are compared to 0 without ISNULL, so a row holding
      ' NULL in either column is not selected here, unlike the ISNULL checks in the methods above.
      Using dt As DataTable = SQL.Q(
        BdItem.Alunos,
        InovarDal.DALIDENT.DB.Select(HorarioTable.Columns.Pk_Horario & " PK").From(HorarioTable.Schema).BuildSqlStatement & _
          " WHERE " & HorarioTable.Columns.Dia & " = @data " & _
          " AND " & HorarioTable.Columns.Fk_Turma & " = 0" & _
          " AND " & HorarioTable.Columns.Fk_ActividadeNaoLectiva & " = 0" & _
          " AND " & HorarioTable.Columns.Fk_HorarioAlunosDisciplinaProfessor & " > 0" & _
          " AND ISNULL(" & HorarioTable.Columns.ListaTurmas & ", '') <> ''",
        SQL.Parameter("data", data.Date))
        For Each dr As DataRow In dt.Rows
          Me.Del_Cell(DataRows.Try(dr, "PK", 0), ip, user)
        Next
      End Using
    End Sub

    ''' <summary>
    ''' For the class pkTurma between dataInicio and dataTermo, deletes the other regular-lesson
    ''' rows that fall in the same slot as any row in pksHorarios. A slot means the same start time,
    ''' end time and weekday. Only rows from the same origin application qualify. Support-group and
    ''' non-teaching-activity rows are excluded, and so are the pksHorarios rows themselves, through
    ''' NOT IN.
    ''' </summary>
    Public Sub ApagaRegistosEntreDatasDaTurmaQueCoincidemComOsTemposDosPks(ByVal dataInicio As Date,
                                                                           ByVal dataTermo As Date,
                                                                           ByVal pkTurma As Integer,
                                                                           ByVal pksHorarios As List(Of Integer),
                                                                           ByVal user As String,
                                                                           ByVal ip As String,
                                                                           ByVal app As AppItem)
      ' Every column is selected, because the in-memory filter below needs HoraInicio, HoraTermo
      ' and Dia from each candidate row.
      Using dt As DataTable = SQL.Q(
        BdItem.Alunos,
        InovarDal.DALIDENT.DB.Select.From(HorarioTable.Schema).BuildSqlStatement & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @dataInicio AND @dataTermo " & _
          " AND " & HorarioTable.Columns.Fk_Turma & " = @pkTurma " & _
          " AND ISNULL(" & HorarioTable.Columns.GrupoApoio & ", '') = ''" & _
          " AND ISNULL(" & HorarioTable.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" & _
          " AND " & HorarioTable.Columns.Pk_Horario & " NOT IN " & GLOBAL_.UtilService.BuildIN(pksHorarios, "") & _
          " AND " & HorarioTable.Columns.AplicacaoOrigem & " = @app ",
        SQL.Parameter("dataInicio", dataInicio.Date),
        SQL.Parameter("dataTermo", dataTermo.Date),
        SQL.Parameter("pkTurma", pkTurma),
        SQL.Parameter("app", CInt(app)))
        ' Each reference PK is loaded as a Horario to read its slot. Candidates are then narrowed
        ' within dt, so the database is queried once for the whole range.
        For Each pkHorario As Integer In pksHorarios
          Dim oH As New InovarDal.DALIDENT.Horario(pkHorario)
          ' The times are embedded as quoted string literals in a DataTable.Select expression, so
          ' they must match the stored text exactly.
          For Each dr As DataRow In dt.Select(HorarioTable.Columns.HoraInicio & " = '" & oH.HoraInicio & "' AND " & HorarioTable.Columns.HoraTermo & " = '" & oH.HoraTermo & "'")
            ' The Dia column holds any date in the range, so only the weekday is compared. For
            ' example, a reference row on a Monday at 09:00–10:00 matches candidates at
            ' 09:00–10:00 on every Monday in the range. A missing Dia falls back to 1900-01-01,
            ' and that date's weekday is compared instead.
            If oH.Dia.DayOfWeek = DataRows.Try(dr, HorarioTable.Columns.Dia, New Date(1900, 1, 1)).DayOfWeek Then
              Me.Del_Cell(DataRows.Try(dr, HorarioTable.Columns.Pk_Horario, 0), ip, user)
            End If
          Next
        Next

      End Using
    End Sub

    ''' <summary>
    ''' Same as the class method above, but only on every other week of the range. semanaPar starts
    ''' False and flips at each Sunday. Days before the first Sunday are therefore skipped, the week
    ''' starting at that Sunday is processed, the next is skipped, and so on.
    ''' </summary>
    Public Sub ApagaRegistosEntreDatasComSemanasAlternadasDaTurmaQueCoincidemComOsTemposDosPks(ByVal dataInicio As Date,
                                                                                                   ByVal dataTermo As Date,
                                                                                                   ByVal pkTurma As Integer,
                                                                                                   ByVal pksHorarios As List(Of Integer),
                                                                                                   ByVal user As String,
                                                                                                   ByVal ip As String,
                                                                                                   ByVal app As AppItem)
      Dim semanaPar As Boolean = False
      ' DateDiff counts whole days, so dataTermo is included. If dataTermo is earlier than
      ' dataInicio, the loop does not run.
      For w As Long = 0 To DateDiff(DateInterval.Day, dataInicio, dataTermo)
        Dim currDate As Date = dataInicio.AddDays(w)

        ' Worked example: dataInicio is a Wednesday. Wednesday to Saturday are skipped. The next
        ' Sunday flips semanaPar to True, so Sunday to Saturday are processed. The following
        ' Sunday flips it back, and that week is skipped. If dataInicio is itself a Sunday, the
        ' first week is processed.
        If currDate.DayOfWeek = DayOfWeek.Sunday Then
          semanaPar = Not semanaPar
        End If

        If Not semanaPar Then
          Continue For
        End If

        ' Passing currDate as both bounds makes one query and one delete pass per processed day.
        ApagaRegistosEntreDatasDaTurmaQueCoincidemComOsTemposDosPks(currDate, currDate, pkTurma, pksHorarios, user, ip, app)
      Next w
    End Sub

    ''' <summary>
    ''' Professor counterpart of the class method. It considers pkProfessor's rows in the range that
    ''' are support groups, non-teaching activities or individual lessons, excluding the reference
    ''' PKs. It deletes those that share a start time, end time and weekday with any reference PK.
    ''' Unlike the class version, it does not filter by origin application.
    ''' </summary>
    Public Sub ApagaRegistosEntreDatasDoProfessorQueCoincidemComOsTemposDosPks(ByVal dataInicio As Date,
                                                                               ByVal dataTermo As Date,
                                                                               ByVal pkProfessor As Integer,
                                                                               ByVal pksHorarios As List(Of Integer),
                                                                               ByVal user As String,
                                                                               ByVal ip As String)
      ' The three OR conditions are wrapped in parentheses so the date, professor and NOT IN
      ' conditions apply to all of them.
      Using dt As DataTable = SQL.Q(
        BdItem.Alunos,
        InovarDal.DALIDENT.DB.Select.From(HorarioTable.Schema).BuildSqlStatement & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @dataInicio AND @dataTermo " & _
          " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProfessor " & _
          " AND (ISNULL(" & HorarioTable.Columns.GrupoApoio & ", '') <> ''" & _
          " OR ISNULL(" & HorarioTable.Columns.Fk_ActividadeNaoLectiva & ", 0) <> 0" & _
          " OR ISNULL(" & HorarioTable.Columns.Fk_HorarioAlunosDisciplinaProfessor & ", 0) > 0)" & _
          " AND " & HorarioTable.Columns.Pk_Horario & " NOT IN " & GLOBAL_.UtilService.BuildIN(pksHorarios, ""),
        SQL.Parameter("dataInicio", dataInicio.Date),
        SQL.Parameter("dataTermo", dataTermo.Date),
        SQL.Parameter("pkProfessor", pkProfessor))
        For Each pkHorario As Integer In pksHorarios
          Dim oH As New InovarDal.DALIDENT.Horario(pkHorario)
          ' The candidates are filtered in memory on exact start and end time text, as in the
          ' class method.
          For Each dr As DataRow In dt.Select(HorarioTable.Columns.HoraInicio & " = '" & oH.HoraInicio & "' AND " & HorarioTable.Columns.HoraTermo & " = '" & oH.HoraTermo & "'")
            If oH.Dia.DayOfWeek = DataRows.Try(dr, HorarioTable.Columns.Dia, New Date(1900, 1, 1)).DayOfWeek Then
              Me.Del_Cell(DataRows.Try(dr, HorarioTable.Columns.Pk_Horario, 0), ip, user)
            End If
          Next
        Next

      End Using
    End Sub

    ''' <summary>
    ''' Alternating-week version of the professor method, using the same Sunday toggle. The week
    ''' containing the first Sunday of the range is processed, and then every second week after it.
    ''' </summary>
    Public Sub ApagaRegistosEntreDatasComSemanasAlternadasDoProfessorQueCoincidemComOsTemposDosPks(ByVal dataInicio As Date,
                                                                               ByVal dataTermo As Date,
                                                                               ByVal pkProfessor As Integer,
                                                                               ByVal pksHorarios As List(Of Integer),
                                                                               ByVal user As String,
                                                                               ByVal ip As String)
      Dim semanaPar As Boolean = False
      For w As Long = 0 To DateDiff(DateInterval.Day, dataInicio, dataTermo)
        Dim currDate As Date = dataInicio.AddDays(w)

        If currDate.DayOfWeek = DayOfWeek.Sunday Then
          semanaPar = Not semanaPar
        End If

        If Not semanaPar Then
          Continue For
        End If

        ApagaRegistosEntreDatasDoProfessorQueCoincidemComOsTemposDosPks(currDate, currDate, pkProfessor, pksHorarios, user, ip)
      Next w
    End Sub

#End Region

#Region "Helpers - Sumários"

    ''' <summary>
    ''' Returns whether the event's summary exists, judged by a positive summary PK. An event with a
    ''' positive non-teaching activity is checked as an activity even if it also has a support
    ''' group. A non-blank group is checked as individual support. Anything else is checked as a
    ''' normal lesson.
    ''' </summary>
    Public Function CheckIfScheduleHasActivity(ByVal scheduleID As Integer) As Boolean
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      Dim sumS As New SumariosService()
      If oH.Fk_ActividadeNaoLectiva > 0 Then
        Return ListaSumarioCargo(scheduleID).PK_SumarioActividadeNaoLectiva > 0
      ElseIf Not oH.GrupoApoio Is Nothing AndAlso oH.GrupoApoio.Trim() <> "" Then
        Return ListaSumarioApoioIndividual(scheduleID).Pk_SumarioApoio > 0
      Else
        Return ListaSumario(scheduleID).PK_ProfessorSumario > 0
      End If
    End Function


    ''' <summary>
    ''' Loads the schedule row and looks up its non-teaching-activity summary by professor,
    ''' activity, class, day, start time and the professor–activity link.
    ''' </summary>
    Public Function ListaSumarioCargo(ByVal scheduleID As Integer) As DTOSumariosActividadesNaoLectivas
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      Dim sumS As New SumariosService
      Return sumS.Get_SumarioCargo(oH.Fk_Professor, oH.Fk_ActividadeNaoLectiva, oH.Fk_Turma, oH.Dia, oH.HoraInicio, oH.Fk_ProfessorActividadeNaoLectiva)
    End Function

    ''' <summary>
    ''' Loads the schedule row and looks up its individual-support summary by professor, discipline,
    ''' support group, day and start time.
    ''' </summary>
    Public Function ListaSumarioApoioIndividual(ByVal scheduleID As Integer) As DtoSumarioApoioIndividual
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      Dim sumS As New SumariosService
      Return sumS.Get_SumarioApoioIndividual(oH.Fk_Professor, oH.Fk_Disciplina, oH.GrupoApoio, oH.Dia, oH.HoraInicio)
    End Function

    ''' <summary>
    ''' Normal lesson summaries are keyed by the offer/shift PK. That PK is first resolved from the
    ''' row's class, discipline and shift number, and then passed with the class, day, start time
    ''' and end time.
    ''' </summary>
    Public Function ListaSumario(ByVal scheduleID As Integer) As DTOSumarios
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      Dim sumS As New SumariosService
      Dim trS As New TurmaService
      Dim PKOferta As Integer = trS.Get_PKOfertaTurno(oH.Fk_Turma, oH.Fk_Disciplina, oH.NumeroTurno)
      Return sumS.Get_SumarioNormal(oH.Fk_Disciplina, PKOferta, oH.Fk_Turma, oH.Dia, oH.HoraInicio, oH.HoraTermo)
    End Function

    ''' <summary>
    ''' Deletes the summary linked to the event, choosing its kind by the same precedence as
    ''' CheckIfScheduleHasActivity. It then logs the loaded Horario object. The Horario is read
    ''' before any deletion, so the log records the event's data.
    ''' </summary>
    Public Sub ApagaSumariosDoEvento(ByVal scheduleID As Integer, ByVal user As String, ByVal ip As String)
      Dim log As New LogService(user, ip)
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      Dim pS As New ProfessorService
      If oH.Fk_ActividadeNaoLectiva > 0 Then
        Dim pKSumario As Integer = ListaSumarioCargo(scheduleID).PK_SumarioActividadeNaoLectiva
        pS.ApagarSumarioActividadeNaoLectiva(pKSumario, user, ip)
      ElseIf Not oH.GrupoApoio Is Nothing AndAlso oH.GrupoApoio.Trim() <> "" Then
        Dim pKSumario As Integer = ListaSumarioApoioIndividual(scheduleID).Pk_SumarioApoio
        pS.ApagaSumarioApoioIndividual(pKSumario, user, ip)
      Else
        Dim pKSumario As Integer = ListaSumario(scheduleID).PK_ProfessorSumario
        pS.ApagaSumario(pKSumario, user, ip)
      End If
      log.SetLog("19CF3E09-4D64-4180-94E5-A171CA16BF7F", oH)
    End Sub

    ''' <summary>
    ''' Swaps summary moments between two sets of events. Source events get the target date and
    ''' times, and target events get the source date and times. For example, with a source of Monday
    ''' 10:00–11:00 and a target of Tuesday 14:00–15:00, source summaries move to Tuesday
    ''' 14:00–15:00 and target summaries move to Monday 10:00–11:00.
    ''' </summary>
    Public Sub AlteraMomentoDosSumariosNosEventos(ByVal sourceIDs As IEnumerable(Of Integer), ByVal sourceStart As Date, sourceEnd As Date,
                                                  ByVal targetIDs As IEnumerable(Of Integer), ByVal targetStart As Date, targetEnd As Date,
                                                  ByVal user As String, ByVal ip As String)
      For Each hPK As Integer In sourceIDs
        ' Times are passed as ToShortTimeString text, so their format follows the current culture.
        ' Dates are cut to the day with .Date.
        AlteraMomentoDosSumariosNosEventos(hPK, targetStart.Date, targetStart.ToShortTimeString(), targetEnd.ToShortTimeString(), user, ip)
      Next

      For Each hPK As Integer In targetIDs
        AlteraMomentoDosSumariosNosEventos(hPK, sourceStart.Date, sourceStart.ToShortTimeString(), sourceEnd.ToShortTimeString(), user, ip)
      Next
    End Sub

    ''' <summary>
    ''' Rewrites the date and times of the single summary linked to scheduleID, choosing the summary
    ''' kind by the same precedence as the other helpers.
    ''' </summary>
    Private Sub AlteraMomentoDosSumariosNosEventos(ByVal scheduleID As Integer, ByVal data As Date, ByVal horaInicio As String, ByVal horaTermo As String,
                                                  ByVal user As String, ByVal ip As String)
      Dim log As New LogService(user, ip)
      Dim sumS As New SumariosService
      Dim oH As New InovarDal.DALIDENT.Horario(scheduleID)
      If oH.Fk_ActividadeNaoLectiva > 0 Then
        Dim sum As DTOSumariosActividadesNaoLectivas = ListaSumarioCargo(scheduleID)
        sumS.GravaMomentoSumarioCargo(sum.PK_SumarioActividadeNaoLectiva, data, horaInicio, horaTermo, user, ip)
      ElseIf Not oH.GrupoApoio Is Nothing AndAlso oH.GrupoApoio.Trim() <> "" Then
        Dim sum As DtoSumarioApoioIndividual = ListaSumarioApoioIndividual(scheduleID)
        sumS.GravaMomentoSumarioApoioIndividual(sum.Pk_SumarioApoio, data, horaInicio, horaTermo, user, ip)
      Else
        Dim sum As DTOSumarios = ListaSumario(scheduleID)
        sumS.GravaMomentoSumario(sum.PK_ProfessorSumario, data, horaInicio, horaTermo, user, ip)
      End If
    End Sub

#End Region


    ''' <summary>
    ''' True when the professor has at least one regular class lesson in the range: a positive
    ''' class, no non-teaching activity and no support group. These are the same conditions that
    ''' ApagarAulasDoProf deletes.
    ''' </summary>
    Public Function ListarSeProfTemAulas(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date) As Boolean
      Using dt As DataTable = SQL.Q(
        Bditem.Alunos,
        DB.Select("TOP 1 " & HorarioTable.Columns.Pk_Horario).From(HorarioTable.Schema).BuildSqlStatement() & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange " & _
          " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
          " AND " & HorarioTable.Columns.Fk_Turma & " > 0" & _
          " AND ISNULL(" & HorarioTable.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" & _
          " AND ISNULL(" & HorarioTable.Columns.GrupoApoio & ", '') = ''",
        SQL.Parameter("minRange", minRange.Date),
        SQL.Parameter("maxRange", maxRange.Date),
        SQL.Parameter("pkProf", pkProf))
        ' TOP 1 fetches at most one key, and a positive first cell is taken as "has lessons".
        Return dt.FirstCell(Of Integer)(0) > 0
      End Using
    End Function

    ''' <summary>
    ''' True when the professor has any schedule row of any kind in the date range.
    ''' </summary>
    Public Function ListarSeProfTemHorario(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date) As Boolean
      Using dt As DataTable = SQL.Q(
        Bditem.Alunos,
        DB.Select("TOP 1 " & HorarioTable.Columns.Pk_Horario).From(HorarioTable.Schema).BuildSqlStatement() & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange" & _
          " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf ",
        SQL.Parameter("minRange", minRange.Date),
        SQL.Parameter("maxRange", maxRange.Date),
        SQL.Parameter("pkProf", pkProf))
        Return dt.FirstCell(Of Integer)(0) > 0
      End Using
    End Function

    ''' <summary>
    ''' True when the professor has a row with a positive non-teaching activity in the range. This
    ''' mirrors the ApagarCargosDoProf delete condition.
    ''' </summary>
    Public Function ListarSeProfTemCargos(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date) As Boolean
      Using dt As DataTable = SQL.Q(
        Bditem.Alunos,
        DB.Select("TOP 1 " & HorarioTable.Columns.Pk_Horario).From(HorarioTable.Schema).BuildSqlStatement() & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange" & _
          " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
          " AND " & HorarioTable.Columns.Fk_ActividadeNaoLectiva & " > 0",
        SQL.Parameter("minRange", minRange.Date),
        SQL.Parameter("maxRange", maxRange.Date),
        SQL.Parameter("pkProf", pkProf))
        Return dt.FirstCell(Of Integer)(0) > 0
      End Using
    End Function

    ''' <summary>
    ''' True when the professor has a support-group row in the range. A NULL GrupoApoio makes
    ''' `&lt;&gt; ''` unknown in SQL, so NULL rows are not counted, matching ApagarApoiosDoProf.
    ''' </summary>
    Public Function ListarSeProfTemApoios(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date) As Boolean
      Using dt As DataTable = SQL.Q(
        Bditem.Alunos,
        DB.Select("TOP 1 " & HorarioTable.Columns.Pk_Horario).From(HorarioTable.Schema).BuildSqlStatement() & _
          " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange " & _
          " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
          " AND " & HorarioTable.Columns.GrupoApoio & " <> ''",
        SQL.Parameter("minRange", minRange.Date),
        SQL.Parameter("maxRange", maxRange.Date),
        SQL.Parameter("pkProf", pkProf))
        Return dt.FirstCell(Of Integer)(0) > 0
      End Using
    End Function

    ''' <summary>
    ''' Deletes the professor's regular class lessons in the range, with the same filter as
    ''' ListarSeProfTemAulas. It uses one DELETE statement, so Del_Cell does not run for these rows.
    ''' </summary>
    Public Sub ApagarAulasDoProf(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date, ByVal user As String, ByVal ip As String)
      Dim log As New LogService(user, ip)
      Dim oProf As New InovarDal.DALIDENT.Professor(pkProf)
      ' The log entry is written before the DELETE. It records the key, the zero-padded range and
      ' the professor's name, even if the delete later fails.
      log.SetLog("430631CE-D17B-4583-9BE5-CC9DF62EE78B", "PKProf: '{0}' DataMinima: '{1}' DataMaxima: '{2}' Prof: '{3}'".FormatWith(pkProf, minRange.To_ddmmyyyy_ZeroPadded(), maxRange.To_ddmmyyyy_ZeroPadded(), oProf.Nome), Nothing, "")

      SQL.X(Bditem.Alunos, _
            "DELETE " & InovarDal.DALIDENT.Tables.Horario & _
              " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange " & _
            " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
            " AND " & HorarioTable.Columns.Fk_Turma & " > 0" & _
            " AND ISNULL(" & HorarioTable.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" & _
            " AND ISNULL(" & HorarioTable.Columns.GrupoApoio & ", '') = ''",
            SQL.Parameter("minRange", minRange.Date),
            SQL.Parameter("maxRange", maxRange.Date),
            SQL.Parameter("pkProf", pkProf))
    End Sub

    ''' <summary>
    ''' Deletes every row with a positive non-teaching activity for the professor in the range,
    ''' after logging the request with the professor's name.
    ''' </summary>
    Public Sub ApagarCargosDoProf(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date, ByVal user As String, ByVal ip As String)
      Dim log As New LogService(user, ip)
      Dim oProf As New InovarDal.DALIDENT.Professor(pkProf)
      log.SetLog("F2EEDB34-E266-4EB4-B9C8-F0A4D261D9E2", "PKProf: '{0}' DataMinima: '{1}' DataMaxima: '{2}' Prof: '{3}'".FormatWith(pkProf, minRange.To_ddmmyyyy_ZeroPadded(), maxRange.To_ddmmyyyy_ZeroPadded(), oProf.Nome), Nothing, "")

      SQL.X(Bditem.Alunos, _
            "DELETE " & InovarDal.DALIDENT.Tables.Horario & _
              " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange " & _
            " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
            " AND " & HorarioTable.Columns.Fk_ActividadeNaoLectiva & " > 0",
            SQL.Parameter("minRange", minRange.Date),
            SQL.Parameter("maxRange", maxRange.Date),
            SQL.Parameter("pkProf", pkProf))
    End Sub

    ''' <summary>
    ''' Deletes every support-group row of the professor in the range, across all disciplines,
    ''' groups and applications, after logging.
    ''' </summary>
    Public Sub ApagarApoiosDoProf(ByVal pkProf As Integer, ByVal minRange As Date, ByVal maxRange As Date, ByVal user As String, ByVal ip As String)
      Dim log As New LogService(user, ip)
      Dim oProf As New InovarDal.DALIDENT.Professor(pkProf)
      log.SetLog("D251A952-ABD5-4BE3-A724-C518CFAABFA3", "PKProf: '{0}' DataMinima: '{1}' DataMaxima: '{2}' Prof: '{3}'".FormatWith(pkProf, minRange.To_ddmmyyyy_ZeroPadded(), maxRange.To_ddmmyyyy_ZeroPadded(), oProf.Nome), Nothing, "")

      SQL.X(Bditem.Alunos, _
            "DELETE " & InovarDal.DALIDENT.Tables.Horario & _
              " WHERE " & HorarioTable.Columns.Dia & " BETWEEN @minRange AND @maxRange " & _
            " AND " & HorarioTable.Columns.Fk_Professor & " = @pkProf " & _
            " AND " & HorarioTable.Columns.GrupoApoio & " <> ''",
            SQL.Parameter("minRange", minRange.Date),
            SQL.Parameter("maxRange", maxRange.Date),
            SQL.Parameter("pkProf", pkProf))
    End Sub

    ''' <summary>
    ''' Narrower overload that deletes only the professor's support rows for one discipline, one
    ''' exact group and one origin application in the range. It logs under the same identifier as
    ''' the range-only overload, with the extra filters appended.
    ''' </summary>
    Public Sub ApagarApoiosDoProf(ByVal pkProf As Integer, ByVal pkDisciplina As Integer, grupo As String, ByVal aplicacao As AppItem, ByVal minRange As Date, ByVal maxRange As Date, ByVal user As String, ByVal ip As String)
      ' A blank group would match rows with an empty GrupoApoio, which are non-support rows. SQL
      ' Server pads trailing spaces when comparing, so a whitespace-only group would match them
      ' too. Returning early prevents deleting those rows.
      If String.IsNullOrWhiteSpace(grupo) Then
        Return
      End If

      Dim log As New LogService(user, ip)
      Dim oProf As New InovarDal.DALIDENT.Professor(pkProf)
      log.SetLog("D251A952-ABD5-4BE3-A724-C518CFAABFA3", "PKProf: '{0}' DataMinima: '{1}' DataMaxima: '{2}' Prof: '{3}' PKDisciplina: '{4}' Grupo: '{5}' Aplicação: '{6}'".FormatWith(pkProf, minRange.To_ddmmyyyy_ZeroPadded(), maxRange.To_ddmmyyyy_ZeroPadded(), oProf.Nome, pkDisciplina, grupo, CInt(aplicacao)), Nothing, "")

      SQL.X(BdItem.Alunos,
            $"DELETE {InovarDal.DALIDENT.Tables.Horario}" & _
            $" WHERE {HorarioTable.Columns.Dia} BETWEEN @minRange AND @maxRange " & _
            $" AND {HorarioTable.Columns.Fk_Professor} = @pkProf " & _
            $" AND {HorarioTable.Columns.GrupoApoio} = @grupo " & _
            $" AND {HorarioTable.Columns.Fk_Disciplina} = @pkDisciplina " & _
            $" AND {HorarioTable.Columns.AplicacaoOrigem} = @aplicacao",
            SQL.Parameter("minRange", minRange.Date),
            SQL.Parameter("maxRange", maxRange.Date),
            SQL.Parameter("pkProf", pkProf),
            SQL.Parameter("grupo", grupo),
            SQL.Parameter("pkDisciplina", pkDisciplina),
            SQL.Parameter("aplicacao", CInt(aplicacao))
            )
    End Sub

  End Class

End Namespace
