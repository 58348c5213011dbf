' Answers timetable questions against the Horario table for teachers and classes, and copies a
' weekly schedule forward. It finds the slots where a substitute may record a lesson summary. It
' builds a teacher's timetable with class, year, room, subject and non-teaching activity names. It
' lists a class's distinct lesson times for a day, and its COUNT-based checks tell whether a
' teacher has any rows in a date range. Each query method builds SQL text from generated column
' names with named parameters, runs it through SQL.Q or the SubSonic query builder, and reads
' every column through row.Try with a fallback default. A private routine walks day by day up to
' the end of the third period and upserts copies of the source rows.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.E360WsProxy
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.PresencasProfessor
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Data.SqlClient

Namespace EnsinoBasico
    Partial Public Class HorariosService

#Region "HORÁRIO PROFESSOR"


#Region "SALAS LIVRES"

#Region "FAZER SUMÁRIO"

        ''' <summary>
        ''' Para a gravação do sumário pela substituição, vai devolver apenas os tempos lectivos em que o professor tem/teria aulas
        ''' Esse comportamento surge para impedir de gravar sumários em blocos que com a junção de blocos posterior, não resultarem com aulas dadas ao professor.
        ''' </summary>
        Public Function Get_QuandoProfessorPodeFazerSumarioSubstituicao(pkProfessor As Integer, fkTurma As Integer, pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, turno As Integer, dataInicio As Date, dataTermo As Date, ignoraLimitacaoDatas As Boolean, fkTipoDisciplina As Integer, usaPontualidade As Boolean, pk_OfertaTurno As Integer, anoLetivo As Integer) As List(Of DTOCelulaHorario)
            ' Builds the substitute's eligible slots from the teacher's own Horario rows, dropping
            ' any slot that the occupied-cell list already holds for the same offer shift.
            Dim resultado As New List(Of DTOCelulaHorario)
            ' The bounds are copied into working variables, so the adjustments below never touch
            ' the caller's dataInicio and dataTermo.
            Dim dataInicioHorario As Date = dataInicio
            Dim dataTermoHorario As Date = dataTermo
            ' Loads the Configuracao record whose Fk_Escola column equals 1; only its
            ' VeSeAlunoJaTemSumario flag is read here.
            Dim configs As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)


            ' Only when ignoraLimitacaoDatas is False are the working bounds handed to
            ' GetDatasMinMaxParaFazerSumarioNormal, together with Now, the school year, class,
            ' subject and the punctuality flag.
            If Not ignoraLimitacaoDatas Then GetDatasMinMaxParaFazerSumarioNormal(dataInicioHorario, dataTermoHorario, Now, anoLetivo, False, fkTurma, pkDisciplina, usaPontualidade, True)
            ' VB converts a Date whose time is midnight to text with the date only, so appending a
            ' time and parsing it again sets that time. A midnight start becomes 00:00:01.
            If dataInicioHorario.Hour = 0 AndAlso dataInicioHorario.Minute = 0 AndAlso dataInicioHorario.Second = 0 Then dataInicioHorario = Date.Parse(dataInicioHorario & " 00:00:01")
            ' A midnight end becomes 23:59:59 of the same day, so a lesson starting at, say, 15:30
            ' on the last day still passes the IsBetween check below.
            If dataTermoHorario.Hour = 0 AndAlso dataTermoHorario.Minute = 0 AndAlso dataTermoHorario.Second = 0 Then dataTermoHorario = Date.Parse(dataTermoHorario & " 23:59:59")


            Dim tempos As New List(Of DTOProfessorDisciplinaCelulaHorario)

            ' Without the configuration flag, tempos stays empty and no slot is ever excluded as
            ' already summarised.
            If configs.VeSeAlunoJaTemSumario Then
                tempos = (New ProfessorService).Get_CelulasOcupadosDentroDoIntervaloSubstituicao(dataInicioHorario, dataTermoHorario, fkTurma, True)
            End If


            Dim utilServices As New UtilService
            Dim presencaService As New PresencaService

            ' The SQL filter compares only the date parts of the bounds. A null option group or
            ' discipline type counts as 0, so callers pass 0 to match rows where these are unset.
            ' Rows come back ordered by day and then start time, which gives the result its order.
            Using query As System.Data.DataTable = SQL.Q(SubsonicProviderHelpers.Ident,
                             DALIDENT.DB.Select.From(DALIDENT.Horario.Schema).BuildSqlStatement & " WHERE " &
                             utilServices.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "de", "ate") & " AND " &
                             DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
                             DALIDENT.Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND ISNULL(" &
                             DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) = @fkGrupoOpcaoDisciplinar  AND " &
                             DALIDENT.Horario.Columns.Fk_Turma & " = @fkTurma  AND " &
                             DALIDENT.Horario.Columns.NumeroTurno & " = @turno  AND ISNULL(" &
                             DALIDENT.Horario.Columns.Fk_TipoDisciplina & ", 0) = @fkTipoDisciplina  ORDER BY " &
                             DALIDENT.Horario.Columns.Dia & ", " & DALIDENT.Horario.Columns.HoraInicio,
                             Parameter("de", dataInicioHorario.Date),
                             {
                             Parameter("ate", dataTermoHorario.Date),
                             Parameter("pkProfessor", pkProfessor),
                             Parameter("pkDisciplina", pkDisciplina),
                             Parameter("fkGrupoOpcaoDisciplinar", fkGrupoOpcaoDisciplinar),
                             Parameter("fkTurma", fkTurma),
                             Parameter("turno", turno),
                             Parameter("fkTipoDisciplina", fkTipoDisciplina)
                             })

                ' A row with no start or end time falls back to "00:00", and its full timestamp
                ' then lands at midnight of its day.
                For Each row As DataRow In query.Rows
                    Dim dia As Date = row(DALIDENT.Horario.Columns.Dia)
                    Dim horaInicio As String = row.Try(DALIDENT.Horario.Columns.HoraInicio, "00:00")
                    Dim horaTermo As String = row.Try(DALIDENT.Horario.Columns.HoraTermo, "00:00")
                    ' The day is formatted as zero-padded day/month/year and joined with the start
                    ' time, giving the exact moment of the lesson to compare against the
                    ' time-bearing bounds.
                    Dim dataCompleta As Date = Date.Parse(dia.To_ddmmyyyy_ZeroPadded & " " & horaInicio)

                    ' This second check applies the time of day that the SQL ignored. For example,
                    ' if the working start is 10:00, a 08:00 lesson on that first day is dropped
                    ' while a 11:00 one is kept.
                    If (dataCompleta.IsBetween(dataInicioHorario, dataTermoHorario)) Then

                        ' A slot is skipped when an occupied cell has exactly the same timestamp
                        ' and the same offer shift as the one requested. A cell for another offer
                        ' shift at the same time does not block it.
                        Dim teste = tempos.Where(Function(tempo) tempo.Data = dataCompleta AndAlso tempo.PK_OfertaTurno = pk_OfertaTurno)
                        If teste.Count > 0 Then
                            Continue For
                        End If
                        ' The DTO keeps the row's raw hour strings. Its key falls back to 0 if
                        ' Pk_Horario cannot be read.
                        resultado.Add(New DTOCelulaHorario(row.Try(DALIDENT.Horario.Columns.Pk_Horario, 0), dia, horaInicio, horaTermo))
                    End If


                Next
            End Using


            Return resultado
        End Function
#End Region

#End Region


#Region "Horarios"

#Region "DELETE"

        ''' <summary>
        ''' Iterates every calendar day from nextMonday through termo3P, both included, and upserts
        ''' a copy of each source row whose weekday matches that day.
        ''' </summary>
        Private Sub CopiaHorarioParaFuturo(nextMonday As Date, termo1P As Date, inicio2P As Date, termo2P As Date, inicio3P As Date, termo3P As Date, semanasAlternadas As Boolean, source As IEnumerable(Of DTOHorario), user As String, ip As String)
            Dim util As New UtilService
            ' Parity flag toggled every Sunday, starting False. With semanasAlternadas, days are
            ' copied only while it is True. Starting on a Monday, days 0 to 5 are skipped and day
            ' 6 (Sunday) flips the flag on. Days 6 to 12 are then copied, and day 13 flips it off
            ' again. The copied blocks therefore run from Sunday to Saturday on every second week.
            Dim semanasAlternadasEhParImpar As Boolean = False
            For i As Long = 0 To DateDiff(DateInterval.Day, nextMonday, termo3P)
                Dim proximoDia As Date = nextMonday.AddDays(i)

                ' The toggle happens before the skip test, so the Sunday that starts a copied week
                ' is itself copied.
                If proximoDia.DayOfWeek = DayOfWeek.Sunday Then
                    semanasAlternadasEhParImpar = Not semanasAlternadasEhParImpar
                End If
                If semanasAlternadas AndAlso Not semanasAlternadasEhParImpar Then Continue For
                ' Days strictly between the end of one period and the start of the next are
                ' skipped. The boundary days themselves are still copied.
                If proximoDia > termo1P AndAlso proximoDia < inicio2P Then Continue For
                If proximoDia > termo2P AndAlso proximoDia < inicio3P Then Continue For

                ' Days that UtilService reports as holidays get no copy, whatever the weekday.
                If util.DiaFeriado(proximoDia) Then Continue For
                ' The DTOs from source are changed in place on every matching day. After the loop
                ' they hold PK_Horario 0 and the last day they were copied to, which callers that
                ' reuse source will see.
                For Each copiaHorario In source.Where(Function(d) d.Dia.DayOfWeek = proximoDia.DayOfWeek)
                    copiaHorario.PK_Horario = 0
                    copiaHorario.Dia = proximoDia
                    UpsertSchedule(copiaHorario, user, ip)
                Next
            Next
        End Sub

#End Region

#Region "SELECT"

        ''' <summary>
        ''' Returns the teacher's Horario rows between the two dates, excluding rows with a
        ''' non-empty GrupoApoio. Each row is enriched with room, class, year, offer keys, subject
        ''' abbreviation and activity name. Rows are ordered by start time only, not by day, so
        ''' lessons of different days are interleaved.
        ''' </summary>
        Public Function Get_HorarioDocente_AulasECargos(pkProfessor As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorario)
            Dim resultados As New List(Of DTOHorario)

            Dim utilServices As New UtilService
            Dim turmaServices As New TurmaService
            ' Column aliases are fixed here because the loop below reads the columns by these
            ' names. The room comes through a left outer join, so rows with no room still appear
            ' with a null Sala.
            Dim sqlHorario = DALIDENT.DB.Select(
                        DALIDENT.Horario.Columns.Pk_Horario & " Pk_Horario",
                        DALIDENT.Horario.Columns.HoraInicio & " HoraInicio",
                        DALIDENT.Horario.Columns.HoraTermo & " HoraTermo",
                        DALIDENT.Horario.Columns.NumeroTurno & " NumeroTurno",
                        DALIDENT.Horario.Columns.GrupoApoio & " GrupoApoio",
                        DALIDENT.Horario.Columns.Fk_Turma & " Fk_Turma",
                        DALIDENT.Horario.Columns.Fk_Disciplina & " Fk_Disciplina",
                        DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                        DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " Fk_ActividadeNaoLectiva",
                        DALIDENT.Horario.Columns.AplicacaoOrigem & " AplicacaoOrigem",
                        DALIDENT.Horario.Columns.Dia & " Data",
                        DALIDENT.Sala.Columns.Pk_Sala & " Pk_Sala",
                        DALIDENT.Sala.Columns.Abreviatura & " Sala",
                        DALIDENT.Horario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina").From(DALIDENT.Horario.Schema).LeftOuterJoin(DALIDENT.Sala.Pk_SalaColumn, DALIDENT.Horario.Fk_SalaColumn).BuildSqlStatement &
                        " WHERE " & DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
                        utilServices.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") & " AND " &
                        DALIDENT.Horario.Columns.GrupoApoio & " = ''  ORDER BY " & DALIDENT.Horario.Columns.HoraInicio


            ' Only the date parts of the bounds are sent, so the times the caller passes have no
            ' effect.
            Dim horario As System.Data.DataTable = SQL.Q(SubsonicProviderHelpers.Ident, sqlHorario, Parameter("pkProfessor", pkProfessor),
                                                                      {
                                                                        Parameter("dataInicio", dataInicio.Date),
                                                                         Parameter("dataTermo", dataTermo.Date)
                                                                      })
            ' An empty timetable returns an empty list before any of the lookups below are run.
            If horario.Rows.Count = 0 Then Return resultados

            ' Loads every curricular offer shift this teacher is assigned to, limited to the
            ' classes and subjects that appear in the timetable. Each row links subject, option
            ' group and shift number to its offer keys and class name, and is matched per row in
            ' the loop.
            Dim listaDisciplinas = DALENSINOBASICO.DB.Select(
                        "DISTINCT " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " Pk_Disciplina",
                        DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                        DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                        DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                        DALENSINOBASICO.OfertaTurno.Columns.Numero & " Numero",
                        DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " FK_Turma",
                        DALENSINOBASICO.Turma.Columns.Designacao & " Turma").From(DALENSINOBASICO.MatrizCurricular.Schema).
                        InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                        InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                        InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                        InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                        Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).In(DataTables.Distinct(horario, "Fk_Turma")).
                        And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(DataTables.Distinct(horario, "Fk_Disciplina")).
                        And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).ExecuteDataSet.Tables(0)

            ' The teacher record is loaded once, and its Nome is copied into every DTO.
            Dim professor As New DALIDENT.Professor(pkProfessor)

            ' Activity map keyed by the distinct Fk_ActividadeNaoLectiva values, including 0 for
            ' ordinary lessons. The lookup below indexes it directly, so it relies on an entry
            ' existing for each of those ids.
            Dim listaActividades As Dictionary(Of Integer, ActividadesNaoLectiva) =
                UtilService.HashActividadesNaoLectiva(DataTables.Distinct(horario, "Fk_ActividadeNaoLectiva"))

            Dim turmaNovoLayoutService As New TurmaServiceNovoLayout()
            ' Subject labels are fetched in one batch for all offer shifts found, rather than once
            ' per row.
            Dim disciplinasPorOfertaTurno As Dictionary(Of Integer, DTODescricaoDisciplinaOfertaTurno) = turmaNovoLayoutService.DaListaNomeDisciplinasPelasOfertasTurnos(DataTables.Distinct(listaDisciplinas, "Pk_OfertaTurno"))

            For Each row As System.Data.DataRow In horario.Rows
                ' Missing start or end times default to the current time as short text, not to
                ' midnight.
                Dim horaInicio As String = row.Try("HoraInicio", Now.ToShortTimeString)
                Dim horaTermo As String = row.Try("HoraTermo", Now.ToShortTimeString)
                Dim numeroTurno As Integer = row.Try(Of Integer)("NumeroTurno", 0)
                Dim fkTurma As Integer = row.Try(Of Integer)("Fk_Turma", 0)
                Dim fkDisciplina As Integer = row.Try(Of Integer)("Fk_Disciplina", 0)
                Dim fkGrupoOpcao As Integer = row.Try(Of Integer)("Fk_GrupoOpcaoDisciplinar", 0)
                Dim fkActividade As Integer = row.Try(Of Integer)("Fk_ActividadeNaoLectiva", 0)
                Dim designacaoSala As String = row.Try(Of String)("Sala", "Sem sala")
                Dim fkTipoDisciplina As Integer = row.Try("FK_TipoDisciplina", 0)

                Dim actividadeNaoLectiva As ActividadesNaoLectiva = listaActividades(fkActividade)

                ' Builds a DataTable.Select expression such as "Pk_Disciplina = 12 AND
                ' Fk_GrupoOpcaoDisciplinar = 0 AND Numero = 1 AND FK_Turma = 7". Only the first
                ' matching offer row is used.
                Dim filtro As String() = {"Pk_Disciplina = " & fkDisciplina, "Fk_GrupoOpcaoDisciplinar = " & fkGrupoOpcao, "Numero = " & numeroTurno, "FK_Turma = " & fkTurma}
                Dim listaDeCriterioParaProcurar As DataRow() = listaDisciplinas.Select(String.Join(" AND ", filtro))
                Dim fkOfertaTurno As Integer = 0
                Dim fkOfertaCurricular As Integer = 0
                Dim nomeTurma As String = "Sem turma"
                Dim nomeAno As String = "Sem ano"
                ' With no matching offer, the keys stay 0 and the names stay "Sem turma" and "Sem
                ' ano". The year name is looked up only when a match exists.
                If listaDeCriterioParaProcurar.Length > 0 Then
                    fkOfertaTurno = listaDeCriterioParaProcurar(0).Try(Of Integer)("Pk_OfertaTurno", 0)
                    fkOfertaCurricular = listaDeCriterioParaProcurar(0).Try(Of Integer)("Pk_OfertaCurricular", 0)
                    nomeTurma = listaDeCriterioParaProcurar(0).Try(Of String)("Turma", "Sem turma")
                    nomeAno = turmaServices.DaNomeAnoTurma(fkTurma)
                End If


                Dim siglaDisciplina As String = ""
                ' An unmatched row has offer shift 0, so its abbreviation stays empty unless the
                ' label map happens to hold key 0. The same text fills both subject fields of the
                ' DTO.
                If disciplinasPorOfertaTurno.ContainsKey(fkOfertaTurno) Then siglaDisciplina = disciplinasPorOfertaTurno(fkOfertaTurno).Texto

                ' AplicacaoOrigem falls back to 2 when the stored value is null.
                resultados.Add(New DTOHorario(row.Try(Of Integer)("Pk_Horario", 0),
                                              row.Try(Of Date)("Data", New Date(1900, 1, 1)),
                                              horaInicio,
                                              horaTermo,
                                              numeroTurno, "",
                                              pkProfessor, fkTurma, fkDisciplina,
                                              fkGrupoOpcao,
                                              fkActividade,
                                              row.Try(Of Integer)("Pk_Sala", 0),
                                              siglaDisciplina,
                                              designacaoSala,
                                              fkOfertaTurno,
                                              fkOfertaCurricular,
                                              professor.Nome,
                                              actividadeNaoLectiva.Actividade,
                                              siglaDisciplina,
                                              fkTipoDisciplina,
                                              nomeAno,
                                              nomeTurma,
                                              row.Try(Of Integer)("AplicacaoOrigem", 2)
                        ))
            Next
            ' Both tables are disposed by hand here because they are not in Using blocks.
            listaDisciplinas.Dispose()
            horario.Dispose()
            Return resultados
        End Function


        ''' <summary>
        ''' Grouping on Dia yields one row per distinct date for the class, subject and option
        ''' group, in ascending order. The option group is compared directly, not through ISNULL as
        ''' in the queries above.
        ''' </summary>
        Public Function ListarDatasParaADisciplinaDaTurma(pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of Date)
            Using resultado As System.Data.DataTable =
                DALIDENT.DB.Select(SubsonicExtensions.Group(DALIDENT.Horario.DiaColumn, "Dia")).From(DALIDENT.Horario.Schema).
                      Where(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(pkTurma).
                      And(DALIDENT.Horario.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                      And(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcaoDisciplinar).
                      OrderAsc(DALIDENT.Horario.Columns.Dia).ExecuteDataSet.Tables(0)

                ' Converts the single grouped column into a list of dates.
                Return DataTables.Distinct(Of Date)(resultado, "Dia")
            End Using
        End Function

        ''' <summary>
        ''' Lists the distinct lesson times of one class and subject on a given date. Support-group
        ''' rows and non-teaching activities are excluded, so only timetabled lessons count. This
        ''' query runs on the BdItem.BD9 connection rather than the Ident one used elsewhere.
        ''' </summary>
        Public Function Get_TemposLectivosTurmaDisciplinaDoDia(data As DateTime, pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOTempoLectivoSimples)
            Dim resultado As New List(Of DTOTempoLectivoSimples)
            Dim servicoUtil = New UtilService()

            ' Sequential ids follow the start-time order. For example, rows 08:30–09:20 and
            ' 09:30–10:20 become ids 1 and 2. Two rows with the same start and end times, such as
            ' two teachers sharing a slot, collapse into one id through DISTINCT.
            Dim idLimit As Integer = 1

            Dim sqlHorario = DALIDENT.DB.Select("DISTINCT " & DALIDENT.Horario.Columns.HoraInicio & " HoraInicio", DALIDENT.Horario.Columns.HoraTermo & " HoraTermo").From(DALIDENT.Horario.Schema).BuildSqlStatement &
                         " WHERE " & DALIDENT.Horario.Columns.Fk_Turma & " = @pkTurma AND " &
                         servicoUtil.SQLDateEqual(DALIDENT.Horario.Columns.Dia, "@data") & " AND " &
                         DALIDENT.Horario.Columns.GrupoApoio & " = ''  AND " &
                         DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " = 0 AND " &
                         DALIDENT.Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
                         DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar  ORDER BY " &
                         DALIDENT.Horario.Columns.HoraInicio


            Using horario As System.Data.DataTable = SQL.Q(BdItem.BD9, sqlHorario,
                                                         Parameter("pkTurma", pkTurma),
                                                          {
                                                            Parameter("data", data.Date),
                                                            Parameter("pkDisciplina", pkDisciplina),
                                                            Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar)
                                                          })


                For Each row As System.Data.DataRow In horario.Rows
                    ' Missing times become empty strings, but the row still takes an id.
                    resultado.Add(New DTOTempoLectivoSimples(idLimit, row.Try(Of String)("HoraInicio", ""), row.Try(Of String)("HoraTermo", "")))
                    idLimit += 1
                Next
            End Using


            Return resultado
        End Function

        ''' <summary>
        ''' Same numbering of distinct lesson times as the method above, but across every subject of
        ''' the class on that date.
        ''' </summary>
        Public Function Get_TemposLectivosTurmaDoDia(data As DateTime, pkTurma As Integer) As List(Of DTOTempoLectivoSimples)
            Dim resultado As New List(Of DTOTempoLectivoSimples)
            Dim servicoUtil = New UtilService()

            Dim idLimit As Integer = 1

            Dim sqlHorario = DALIDENT.DB.Select("DISTINCT " & DALIDENT.Horario.Columns.HoraInicio & " HoraInicio", DALIDENT.Horario.Columns.HoraTermo & " HoraTermo").From(DALIDENT.Horario.Schema).BuildSqlStatement &
                         " WHERE " & DALIDENT.Horario.Columns.Fk_Turma & " = @pkTurma  AND " &
                         servicoUtil.SQLDateEqual(DALIDENT.Horario.Columns.Dia, "@data") & " AND " &
                         DALIDENT.Horario.Columns.GrupoApoio & " = ''  AND " &
                         DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " = 0 ORDER BY " &
                         DALIDENT.Horario.Columns.HoraInicio


            Using horario As System.Data.DataTable = SQL.Q(BdItem.BD9, sqlHorario,
                                                         Parameter("pkTurma", pkTurma),
                                                          {Parameter("data", data.Date)})


                For Each row As System.Data.DataRow In horario.Rows
                    resultado.Add(New DTOTempoLectivoSimples(idLimit, row.Try(Of String)("HoraInicio", ""), row.Try(Of String)("HoraTermo", "")))
                    idLimit += 1
                Next
            End Using

            Return resultado
        End Function

        ''' <summary>
        ''' True when the teacher has at least one Horario row in the date range for that activity
        ''' id and class. Only the date parts of the bounds are compared.
        ''' </summary>
        Public Function Check_IfProfHasActivity(pkProfessor As Integer, dataInicio As Date, dataTermo As Date, pkActividadeNaoLectiva As Integer, pkTurma As Integer) As Boolean
            Dim servicoUtil As New UtilService()
            Using quantidade As System.Data.DataTable =
                SQL.Q(SubsonicProviderHelpers.Ident,
                      DALIDENT.DB.Select("COUNT(" & DALIDENT.Horario.Columns.Pk_Horario & ")").From(DALIDENT.Horario.Schema).BuildSqlStatement & " WHERE " &
                      DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor AND " &
                      servicoUtil.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") & " AND " &
                      DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " = @pkActividadeNaoLectiva  AND " &
                      DALIDENT.Horario.Columns.Fk_Turma & " = @pkTurma ",
                      SQL.Parameter("pkProfessor", pkProfessor),
                      {
                      SQL.Parameter("dataInicio", dataInicio.Date),
                       SQL.Parameter("dataTermo", dataTermo.Date),
                        SQL.Parameter("pkActividadeNaoLectiva", pkActividadeNaoLectiva),
                         SQL.Parameter("pkTurma", pkTurma)})


                ' FirstCell falls back to 0 when no cell can be read, which gives False.
                Return DataTables.FirstCell(Of Integer)(quantidade, 0) > 0
            End Using
        End Function

        ''' <summary>
        ''' True when the teacher has any Horario row in the range, whether a lesson or a
        ''' non-teaching activity and whatever the class.
        ''' </summary>
        Public Function Check_IfProfHasActivity(pkProfessor As Integer, dataInicio As Date, dataTermo As Date) As Boolean
            Dim servicoUtil As New UtilService()
            Using quantidade As System.Data.DataTable =
                SQL.Q(SubsonicProviderHelpers.Ident,
                      DALIDENT.DB.Select("COUNT(" & DALIDENT.Horario.Columns.Pk_Horario & ")").From(DALIDENT.Horario.Schema).BuildSqlStatement & " WHERE " &
                      DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
                      servicoUtil.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo"),
                      SQL.Parameter("pkProfessor", pkProfessor),
                      {
                      SQL.Parameter("dataInicio", dataInicio.Date),
                       SQL.Parameter("dataTermo", dataTermo.Date)})


                Return DataTables.FirstCell(Of Integer)(quantidade, 0) > 0
            End Using
        End Function
        ''' <summary>
        ''' True when the teacher has at least one row for that class, subject and option group in
        ''' the range. The option group must match exactly, so passing 0 does not match rows where
        ''' it is null.
        ''' </summary>
        Public Function Check_IfProfHasActivityTo(pkProfessor As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTurma As Integer, dataInicio As Date, dataTermo As Date) As Boolean
            Dim servicoUtil As New UtilService()
            Using quantidade As System.Data.DataTable =
                SQL.Q(SubsonicProviderHelpers.Ident,
                      DALIDENT.DB.Select("COUNT(" & DALIDENT.Horario.Columns.Pk_Horario & ")").From(DALIDENT.Horario.Schema).BuildSqlStatement & " WHERE " &
                      DALIDENT.Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
                      DALIDENT.Horario.Columns.Fk_Turma & " = @pkTurma  AND " &
                      DALIDENT.Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
                      DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar  AND " &
                      servicoUtil.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo"),
                      SQL.Parameter("pkProfessor", pkProfessor),
                      {
                      SQL.Parameter("pkTurma", pkTurma),
                      SQL.Parameter("pkDisciplina", pkDisciplina),
                      SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar),
                      SQL.Parameter("dataInicio", dataInicio.Date),
                       SQL.Parameter("dataTermo", dataTermo.Date)})


                Return DataTables.FirstCell(Of Integer)(quantidade, 0) > 0
            End Using
        End Function

#End Region

#End Region

#End Region

    End Class
End Namespace
