' Builds a class's planning schedule for a period and removes a repeating schedule slot, or the
' summaries recorded against it, across a date range. Get_HorarioTurma_ParaPlanificacao reads the
' Horario rows first, then looks up each row's subject data in one in-memory table of the class's
' curricular offers. The two delete methods classify a DTOHorario the same way: a non-teaching
' activity when FK_ActividadeNaoLectiva is positive, otherwise a support group when GrupoApoio is
' non-blank, otherwise a regular lesson. Each kind is matched by its own key columns, the date
' range and the weekday of schedule.Dia, so one call reaches every row that repeats the slot on
' that weekday in the range.
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports System.Math
Imports MilaLia.Core.Extensions.Strings
Imports galnevex.Services.Cache
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal

Namespace EnsinoBasico
Partial Public Class HorariosService
#Region "Métodos Públicos"

#Region "Solicitar horario"
    ''' <summary>
    ''' Returns one DTOHorario per matching Horario row of the class between the two dates, with
    ''' subject acronym, name and offer keys filled in where a curricular offer matches. It returns
    ''' an empty list, without querying, when pkTurma is 0, and an empty list when no Horario row
    ''' matches.
    ''' </summary>
    Public Function Get_HorarioTurma_ParaPlanificacao(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorario)
        Dim lsHorario As New List(Of DTOHorario)
        If pkTurma = 0 Then Return lsHorario
        Dim utilSV As New UtilService
        Dim allDatas As DataTable
        Dim allDisciplinas As DataTable
        Dim TS As New TurmaService

        ' Only the date parts of the bounds are sent. Rows with Fk_ActividadeNaoLectiva 11, rows
        ' with no positive Fk_Professor, and rows whose AplicacaoOrigem is not 2 are excluded
        ' here, so later steps never see them.
        allDatas = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DALIDENT.DB.Select(
                DALIDENT.Horario.Columns.Pk_Horario & " Pk_Horario",
                DALIDENT.Horario.Columns.Dia & " Dia",
                DALIDENT.Horario.Columns.HoraInicio & " HoraInicio",
                DALIDENT.Horario.Columns.HoraTermo & " HoraTermo",
                DALIDENT.Horario.Columns.NumeroTurno & " NumeroTurno",
                DALIDENT.Horario.Columns.GrupoApoio & " GrupoApoio",
                DALIDENT.Horario.Columns.Fk_Professor & " Fk_Professor",
                DALIDENT.Horario.Columns.Fk_Turma & " Fk_Turma",
                DALIDENT.Horario.Columns.Fk_Disciplina & " Fk_Disciplina",
                DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " Fk_ActividadeNaoLectiva",
                DALIDENT.Horario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina",
                DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva & " Fk_ProfessorActividadeNaoLectiva") _
                 .From(DALIDENT.Horario.Schema).BuildSqlStatement() & " WHERE " & DALIDENT.Horario.Columns.Fk_Turma & " = @pkTurma  AND " & utilSV.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") & " AND " &
                                     DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " <> 11 AND " & DALIDENT.Horario.Columns.Fk_Professor & " > 0 AND " &
                                     DALIDENT.Horario.Columns.AplicacaoOrigem & " = @galmelioAlunos ", SQL.Parameter("pkTurma", pkTurma),
             SQL.Parameter("dataInicio", dataInicio.Date),
             SQL.Parameter("dataTermo", dataTermo.Date),
             SQL.Parameter("galmelioAlunos", 2)
        )
        ' The early return also keeps the empty distinct Fk_Disciplina list out of the IN clause
        ' of the next query.
        If allDatas.Rows.Count = 0 Then
            allDatas.Dispose()
            Return lsHorario
        End If

        ' One query loads every offer and shift of the class for the subjects found above, so the
        ' loop below filters in memory instead of querying once per row. The left join keeps
        ' subjects that have no FK_TipoDisciplina correspondence; such rows carry a null type.
        allDisciplinas = DALENSINOBASICO.DB.Select(
            "DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
            DALENSINOBASICO.Disciplina.Columns.Sigla & " Sigla",
            DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
            DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
            DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
            DALENSINOBASICO.OfertaTurno.Columns.Numero & " Numero",
            DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina") _
            .From(DALENSINOBASICO.Disciplina.Schema) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(allDatas.Distinct("Fk_Disciplina")).ExecuteDataSet.Tables(0)

        ' Each value read passes a fallback: today's date for Dia, the current short time for the
        ' hours, and 0 for the keys.
        For Each r As DataRow In allDatas.Rows
            Dim d As Date = r.Try(Of Date)("Dia", Now.Date)
            Dim horaInicio As String = r.Try(Of String)("HoraInicio", Now.ToShortTimeString)
            Dim horaTermo As String = r.Try(Of String)("HoraTermo", Now.ToShortTimeString)
            Dim numeroTurno As Integer = r.Try("NumeroTurno", 0)
            Dim fkProfessor As Integer = r.Try("Fk_Professor", 0)
            Dim fkTurma As Integer = r.Try("Fk_Turma", 0)
            Dim fkDisciplina As Integer = r.Try("Fk_Disciplina", 0)
            Dim fkGrupoOpcaoDisciplinar As Integer = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim fkActividadeNaoLectiva As Integer = r.Try("Fk_ActividadeNaoLectiva", 0)
            Dim fkTipoDisciplina As Integer = r.Try("FK_TipoDisciplina", 0)
            Dim fk_ProfessorActividadeNaoLectiva As Integer = r.Try("Fk_ProfessorActividadeNaoLectiva", 0)

            ' Filter for DataTable.Select, matching a schedule row to an offer by type, subject,
            ' option group and shift number. ISNULL turns a missing type into 0 so it can be
            ' compared.
            Dim filtro As String() = {
                "ISNULL(FK_TipoDisciplina, 0) = " & fkTipoDisciplina,
                "Pk_Disciplina = " & fkDisciplina,
                "Fk_GrupoOpcaoDisciplinar = " & fkGrupoOpcaoDisciplinar,
                "Numero = " & numeroTurno
            }
            ' With no type on the schedule row, the type clause is dropped and any type matches.
            ' For example, subject 5, group 0 and shift 1 give "Pk_Disciplina = 5 AND
            ' Fk_GrupoOpcaoDisciplinar = 0 AND Numero = 1".
            If fkTipoDisciplina = 0 Then filtro = filtro.Skip(1).ToArray
            ' Select may return several rows; only the first is used below.
            Dim tableDisciplina = allDisciplinas.Select(String.Join(" AND ", filtro))

            ' These defaults stay in the DTO when no offer matches, with both offer keys left at
            ' 0.
            Dim siglaDisciplina As String = "Sem disc."
            Dim nomeDisciplina As String = "Sem disc."
            Dim pkOfertaTurno As Integer = 0
            Dim pkOfertaCurricular As Integer = 0

            ' When an offer matches, the acronym, both offer keys and the full subject name come
            ' from its first row, and each falls back to its own default if the column is null.
            If tableDisciplina.Length > 0 Then
                siglaDisciplina = tableDisciplina(0).Try("Sigla", "Sem disc.a")
                pkOfertaTurno = tableDisciplina(0).Try("Pk_OfertaTurno", 0)
                pkOfertaCurricular = tableDisciplina(0).Try("Pk_OfertaCurricular", 0)
                nomeDisciplina = tableDisciplina(0).Try("Disciplina", "")
            End If


            ' Fields this query does not supply are passed as empty strings or 0. The subject name
            ' and type travel with the row so callers need no further lookup.
            lsHorario.Add(New DTOHorario(r.Try("Pk_Horario", 0),
                                         d, horaInicio, horaTermo, numeroTurno, "", fkProfessor, fkTurma, fkDisciplina,
                                         fkGrupoOpcaoDisciplinar, fkActividadeNaoLectiva, 0, siglaDisciplina, "", pkOfertaTurno, pkOfertaCurricular, "", "", nomeDisciplina, fkTipoDisciplina, "", "", fk_ProfessorActividadeNaoLectiva))
        Next
        ' Both tables are disposed only after every row has been copied into DTOs.
        allDisciplinas.Dispose()
        allDatas.Dispose()
        Return lsHorario


    End Function

    ''' <summary>
    ''' Deletes the summaries recorded for one schedule slot on every date in the range that shares
    ''' the slot's weekday, together with their dependent rows, then writes one log entry. Which
    ''' tables are touched depends on the same three-way classification used by
    ''' DeleteEventoEntreDatas.
    ''' </summary>
    Public Sub DeleteSumariosDoEventoEntreDatas(schedule As DTOHorario, inicio As Date, termo As Date, user As String, ip As String)
        Dim logSV As New LogService(user, ip)
        ' The activity test comes first, so a slot with both an activity and a support group is
        ' handled as an activity.
        If schedule.FK_ActividadeNaoLectiva > 0 Then
            Dim SumarioBody As DTOSumariosActividadesNaoLectivas = ListaSumarioCargo(schedule.PK_Horario)
            ' Non-teaching summaries are deleted directly by times, professor, activity and class.
            ' DATEPART(dw) on both sides keeps only dates falling on the same weekday as
            ' schedule.Dia.
            Dim s As String = "DELETE FROM " & DALENSINOBASICO.Tables.SumariosActividadesNaoLectiva & " WHERE " & New UtilService().SQLIsBetweenParam(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario, "inicio", "termo") &
            " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.HoraInicio & " = @HoraInicio " &
            " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.HoraTermo & " = @HoraTermo " &
            " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Professor & " = @FkProfessor " &
            " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " = @FkActividadeNaoLectiva " &
            " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Turma & " = @FkTurma " &
            " AND DATEPART(dw, " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario & ") = DATEPART(dw, @Dia)"
            SQL.X(SQL.bdidentmais, s,
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("FkProfessor", schedule.FK_Professor),
             SQL.Parameter("FkActividadeNaoLectiva", schedule.FK_ActividadeNaoLectiva),
             SQL.Parameter("FkTurma", schedule.FK_Turma),
             SQL.Parameter("Dia", schedule.Dia.Date)
            )

        ElseIf schedule.GrupoApoio IsNot Nothing AndAlso schedule.GrupoApoio.Trim <> "" Then
            ' Support-group summaries are first selected by key, so that their absence rows can be
            ' removed before the summaries themselves.
            Dim SumarioBody As DtoSumarioApoioIndividual = ListaSumarioApoioIndividual(schedule.PK_Horario)
            Dim s As String = "SELECT " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual & " FROM " & DALENSINOBASICO.Tables.SumarioApoioIndividual & " Where " & New UtilService().SQLIsBetweenParam(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario, "inicio", "termo") &
            " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraInicio & " = @HoraInicio " &
            " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraTermo & " = @HoraTermo " &
            " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina & " = @FkDisciplina " &
            " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor & " = @FkProfessor " &
            " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo & " = @GrupoApoio " &
            " AND DATEPART(dw, " & DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario & ") = DATEPART(dw, @Dia)"
            Dim participantesSumarioApoioInd As DataTable = SQL.Q(SQL.bdidentmais, s,
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("FkDisciplina", schedule.FK_Disciplina),
             SQL.Parameter("FkProfessor", schedule.FK_Professor),
             SQL.Parameter("GrupoApoio", schedule.GrupoApoio),
             SQL.Parameter("FkTurma", schedule.FK_Turma),
            SQL.Parameter("Dia", schedule.Dia.Date)
            )

            ' Appending -1 keeps the key list non-empty, so the loop runs at least once and the IN
            ' clause built from it always has a value.
            Dim lsParticipantesSumarioApoioInd As List(Of Integer) = participantesSumarioApoioInd.Distinct(DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual)
            lsParticipantesSumarioApoioInd.Add(-1)
            ' Absence rows are deleted one summary key at a time, before their summaries.
            For Each pk In lsParticipantesSumarioApoioInd
                Dim pkSumarioApoioIndividual As Integer = pk
                DALENSINOBASICO.SumarioFaltaApoioIndividual.Delete(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio, pkSumarioApoioIndividual)
            Next


            ' The IN list is built from the integer keys selected above plus -1.
            SQL.X(SQL.bdidentmais, "DELETE FROM " & DALENSINOBASICO.Tables.SumarioApoioIndividual & " WHERE " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual & " IN (" & lsParticipantesSumarioApoioInd.ToCsv & ")", SQL.EmptyParam)

        Else
            ' Regular summaries are found through the shift offer of the summary that ListaSumario
            ' returns for this slot, rather than through the professor or class.
            Dim SumarioBody As DTOSumarios = ListaSumario(schedule.PK_Horario)
            Dim s As String = "SELECT " & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & " FROM " & DALENSINOBASICO.Tables.ProfessorSumario &
            " Where " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " = @FkOfertaTurno " &
            " AND " & New UtilService().SQLIsBetweenParam(DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, "inicio", "termo") &
            " AND " & DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio & " = @HoraInicio " &
            " AND " & DALENSINOBASICO.ProfessorSumario.Columns.HoraTermo & " = @HoraTermo " &
            " AND DATEPART(dw, " & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & ") = DATEPART(dw, @Dia)"
            ' Besides the offer, the match uses the range, both times and the weekday of
            ' schedule.Dia.
            Dim PkSumariosList As DataTable = SQL.Q(SQL.bdidentmais, s,
             SQL.Parameter("FkOfertaTurno", SumarioBody.FK_OfertaTurno),
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("Dia", schedule.Dia.Date)
            )

            ' As in the support-group branch, -1 keeps the list and every IN clause below
            ' non-empty.
            Dim LS As List(Of Integer) = PkSumariosList.Distinct(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario)
            LS.Add(-1)

            ' Absences go through FaltasServiceNovoLayout one summary at a time, with user and ip
            ' passed along.
            Dim faltasSV As New FaltasServiceNovoLayout
            For Each Pk In LS
                Dim PkSumario As Integer = Pk
                faltasSV.ApagaFaltaSumario(PkSumario, user, ip)
            Next

            ' The summaries, their block rows and their presence rows are removed by the same key
            ' list.
            DALIDENT.DB.Delete().From(DALENSINOBASICO.ProfessorSumario.Schema).Where(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).In(LS).Execute()
            DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.ProfessorSumarioBloco.Schema).Where(DALENSINOBASICO.ProfessorSumarioBloco.Columns.Fk_ProfessorSumario).In(LS).Execute()
            DALIDENT.DB.Delete().From(DALENSINOBASICO.ProfessorPresenteSumario.Schema).Where(DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(LS).Execute()


            ' A second delete of ProfessorSumario runs on bdidentmais with the same keys.
            SQL.X(SQL.bdidentmais, "DELETE FROM " & DALENSINOBASICO.Tables.ProfessorSumario & " WHERE " & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & " IN (" & LS.ToCsv & ")", SQL.EmptyParam)
            ' Attachments and addenda are removed last, again by the same key list.
            SumariosAnexosService.DeleteAnexosBySumarios(LS)
            SumariosAdendasService.DeleteAdenda(LS, 2, user, ip) ' 2: the addenda of regular summaries, as ProfessorService.Agenda deletes them
        End If
        ' The log entry names both bounds as zero-padded day/month/year and includes the whole
        ' schedule DTO.
        logSV.SetLog("ApagaSumariosEntreDatas::" & inicio.To_ddmmyyyy_ZeroPadded & "//" & termo.To_ddmmyyyy_ZeroPadded, schedule)
    End Sub

    ''' <summary>
    ''' Deletes the Horario rows that repeat this slot on the weekday of schedule.Dia within the
    ''' range. It removes only schedule rows; summaries are handled by
    ''' DeleteSumariosDoEventoEntreDatas.
    ''' </summary>
    Public Sub DeleteEventoEntreDatas(schedule As DTOHorario, inicio As Date, termo As Date, user As String, ip As String)
        Dim logSV As New LogService(user, ip)
        ' The cell deletion is logged by PK_Horario before any row is removed.
        logSV.CelulaHorarioApagada(schedule.PK_Horario)
        ' The same branch order as in the summary deletion decides which key columns identify the
        ' slot.
        If schedule.FK_ActividadeNaoLectiva > 0 Then
            ' Activity slots are matched by professor, both times and activity, with no class or
            ' subject condition.
            Dim s As String = "DELETE FROM " & DALIDENT.Tables.Horario & " WHERE " & New UtilService().SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "inicio", "termo") & " AND " & DALIDENT.Horario.Columns.Fk_Professor & " = @FkProfessor AND " & DALIDENT.Horario.Columns.HoraInicio & " = @HoraInicio AND " & DALIDENT.Horario.Columns.HoraTermo & " = @HoraTermo AND " & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " = @FkActividadeNaoLectiva AND DATEPART(dw, " & DALIDENT.Horario.Columns.Dia & ") = DATEPART(dw, @Dia)"
            SQL.X([Shared].BdItem.bdident, s,
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("FkProfessor", schedule.FK_Professor),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("FkActividadeNaoLectiva", schedule.FK_ActividadeNaoLectiva),
             SQL.Parameter("Dia", schedule.Dia.Date)
            )

        ElseIf schedule.GrupoApoio IsNot Nothing AndAlso schedule.GrupoApoio.Trim <> "" Then
            ' Support-group slots are matched by professor, subject, both times and group name.
            Dim s As String = "DELETE FROM " & DALIDENT.Tables.Horario & " WHERE " & New UtilService().SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "inicio", "termo") & " AND " & DALIDENT.Horario.Columns.Fk_Professor & " = @FkProfessor AND " & DALIDENT.Horario.Columns.Fk_Disciplina & " = @FkDisciplina AND " & DALIDENT.Horario.Columns.HoraInicio & " = @HoraInicio AND " & DALIDENT.Horario.Columns.HoraTermo & " = @HoraTermo AND " & DALIDENT.Horario.Columns.GrupoApoio & " = @GrupoApoio AND DATEPART(dw, " & DALIDENT.Horario.Columns.Dia & ") = DATEPART(dw, @Dia)"
            SQL.X([Shared].BdItem.bdident, s,
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("FkProfessor", schedule.FK_Professor),
             SQL.Parameter("FkDisciplina", schedule.FK_Disciplina),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("GrupoApoio", schedule.GrupoApoio),
             SQL.Parameter("Dia", schedule.Dia.Date)
            )

        Else
            ' Lesson slots are matched by class, subject, both times, option group, subject type
            ' and shift number. Equality on FK_TipoDisciplina and NumeroTurno means only rows with
            ' those exact values are deleted.
            Dim s As String = "DELETE FROM " & DALIDENT.Tables.Horario & " WHERE " & New UtilService().SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "inicio", "termo") & " AND " & DALIDENT.Horario.Columns.Fk_Turma & " = @FkTurma AND " & DALIDENT.Horario.Columns.Fk_Disciplina & " = @FkDisciplina AND " & DALIDENT.Horario.Columns.HoraInicio & " = @HoraInicio AND " & DALIDENT.Horario.Columns.HoraTermo & " = @HoraTermo AND " & DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = @FkGrupoOpcaoDisciplinar AND " & DALIDENT.Horario.Columns.Fk_TipoDisciplina & " = @FkTipoDisciplina AND " & DALIDENT.Horario.Columns.NumeroTurno & " = @NumeroTurno AND DATEPART(dw, " & DALIDENT.Horario.Columns.Dia & ") = DATEPART(dw, @Dia)"
            SQL.X([Shared].BdItem.bdident, s,
             SQL.Parameter("inicio", inicio.Date),
             SQL.Parameter("termo", termo.Date),
             SQL.Parameter("FkTurma", schedule.FK_Turma),
             SQL.Parameter("FkDisciplina", schedule.FK_Disciplina),
             SQL.Parameter("HoraInicio", schedule.HoraInicio),
             SQL.Parameter("HoraTermo", schedule.HoraTermo),
             SQL.Parameter("FkGrupoOpcaoDisciplinar", schedule.FK_GrupoOpcaoDisciplinar),
             SQL.Parameter("FkTipoDisciplina", schedule.FK_TipoDisciplina),
             SQL.Parameter("NumeroTurno", schedule.NumeroTurno),
             SQL.Parameter("Dia", schedule.Dia.Date)
            )
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
