' Lists the timetable slots in which a teacher may record a lesson summary, in four variants:
' support groups, a non-teaching activity, and a class and subject for one or several shifts. Each
' variant first narrows the requested date range to a window around the current time, unless told
' to ignore the limit. It then queries the timetable for slots in that range, ordered by day and
' start time. Finally it drops slots already taken or otherwise ruled out. The window logic in the
' UpdateDatasMinMax and GetDatasMinMax methods is public and shared by all variants.
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.PresencasProfessor
Imports TalroZo.EnsinoBasico.Sumarios

Namespace EnsinoBasico
Partial Public Class HorariosService

    ''' <summary>
    ''' Returns the support slots, for one professor and subject, whose group is among the given
    ''' groups. The slots lie inside the window and are not already occupied. The window runs from
    ''' Now minus the configured non-teaching maximum to Now plus the same maximum, counted in
    ''' working days. This applies only when ignoraLimitacaoDatas is False; otherwise dataInicio and
    ''' dataTermo are used as given.
    ''' </summary>
    Public Function Get_QuandoProfessorApoioPodeFazerSumario(pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String), dataInicio As DateTime, dataTermo As DateTime, ignoraLimitacaoDatas As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Dim toReturn As New List(Of DALDTOs.DTOCelulaHorario)

        Dim mintervaloInicio As DateTime = dataInicio
        Dim mintervalotermo As DateTime = dataTermo

        If Not ignoraLimitacaoDatas Then
            ' Configuration is read from the record whose Fk_Escola column is 1; its non-teaching
            ' minute and day limits set both sides of the window.
            Dim config As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

            ' The negative values move the start back from Now and the positive values move the
            ' end forward. A bound whose offsets are both zero keeps the value passed in.
            UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(mintervaloInicio, mintervalotermo, Now, anoLetivo, -config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, -config.NumeroMaximoDiasParaFazerSumarioNaoLetivo, config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, config.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
        End If


        ' Occupied moments come back as day-plus-start-time values and are compared with each
        ' row's start below.
        Dim mlistOcupados = (New ApoiosService).Get_DatasETemposOcupadosDentroDoIntervalo(mintervaloInicio, mintervalotermo, pkProfessor, pkDisciplina, grupos)

        ' The range parameters use only the date part, so the query returns whole days; start and
        ' end times within those days are not filtered here.
        Using dt = MilaLia.Core.SQL.Q(BdItem.Ident,
DB.Select(Horario.Columns.Pk_Horario & " Pk_Horario",
            Horario.Columns.HoraInicio & " HoraInicio",
            Horario.Columns.HoraTermo & " HoraTermo",
            Horario.Columns.Dia & " Dia").From(Horario.Schema).BuildSqlStatement() & " WHERE " & Horario.Columns.Dia & " BETWEEN @de AND @ate AND " &
 Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
 Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
 Horario.Columns.GrupoApoio & " IN " & UtilService.BuildIN(grupos) &
 " ORDER BY " & String.Join(", ", {Horario.Columns.Dia, Horario.Columns.HoraInicio}), MilaLia.Core.SQL.Parameter("de", mintervaloInicio.Date), MilaLia.Core.SQL.Parameter("ate", mintervalotermo.Date), MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisciplina), MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor))
            For Each row As DataRow In dt.Rows
                Dim mDia As DateTime = CType(row("Dia"), Date)
                Dim mHoraInicio As String = CType(row("HoraInicio"), String)
                ' Builds the slot's start moment from the day and the start-time text. A slot is
                ' skipped only when this value equals an entry in the occupied list exactly.
                Dim mDateTimeCheck = DateTime.Parse(mDia.To_ddmmyyyy_ZeroPadded & " " & mHoraInicio)
                If mlistOcupados.Contains(mDateTimeCheck) Then
                    Continue For
                End If

                toReturn.Add(New DALDTOs.DTOCelulaHorario(row.Try(Of Integer)("Pk_Horario", 0), mDia, mHoraInicio, row.Try("HoraTermo")))

            Next
        End Using

        Return toReturn
    End Function

    ''' <summary>
    ''' Same as the overload above, except that pkSumario is passed on to the occupied-time lookup.
    ''' The window, query and filtering are identical.
    ''' </summary>
    Public Function Get_QuandoProfessorApoioPodeFazerSumario(pkSumario As Integer, pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String), dataInicio As DateTime, dataTermo As DateTime, ignoraLimitacaoDatas As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Dim toReturn As New List(Of DALDTOs.DTOCelulaHorario)

        Dim mintervaloInicio As DateTime = dataInicio
        Dim mintervalotermo As DateTime = dataTermo

        If Not ignoraLimitacaoDatas Then
            Dim config As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

            UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(mintervaloInicio, mintervalotermo, Now, anoLetivo, -config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, -config.NumeroMaximoDiasParaFazerSumarioNaoLetivo, config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, config.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
        End If

        ' Passing pkSumario is the only difference from the other overload; everything after this
        ' uses the returned list the same way.
        Dim mlistOcupados = (New ApoiosService).Get_DatasETemposOcupadosDentroDoIntervalo(pkSumario, mintervaloInicio, mintervalotermo, pkProfessor, pkDisciplina, grupos)

        Using dt = MilaLia.Core.SQL.Q(BdItem.Ident,
DB.Select(Horario.Columns.Pk_Horario & " Pk_Horario",
            Horario.Columns.HoraInicio & " HoraInicio",
            Horario.Columns.HoraTermo & " HoraTermo",
            Horario.Columns.Dia & " Dia").From(Horario.Schema).BuildSqlStatement() & " WHERE " & Horario.Columns.Dia & " BETWEEN @de AND @ate AND " &
 Horario.Columns.Fk_Disciplina & " = @pkDisciplina  AND " &
 Horario.Columns.Fk_Professor & " = @pkProfessor  AND " &
 Horario.Columns.GrupoApoio & " IN " & UtilService.BuildIN(grupos) &
 " ORDER BY " & String.Join(", ", {Horario.Columns.Dia, Horario.Columns.HoraInicio}), MilaLia.Core.SQL.Parameter("de", mintervaloInicio.Date), MilaLia.Core.SQL.Parameter("ate", mintervalotermo.Date), MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisciplina), MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor))
            For Each row As DataRow In dt.Rows
                Dim mDia As DateTime = CType(row("Dia"), Date)
                Dim mHoraInicio As String = CType(row("HoraInicio"), String)
                Dim mDateTimeCheck = DateTime.Parse(mDia.To_ddmmyyyy_ZeroPadded & " " & mHoraInicio)
                If mlistOcupados.Contains(mDateTimeCheck) Then
                    Continue For
                End If


                toReturn.Add(New DALDTOs.DTOCelulaHorario(row.Try(Of Integer)("Pk_Horario", 0), mDia, mHoraInicio, row.Try("HoraTermo")))
            Next
        End Using
        Return toReturn
    End Function


    ''' <summary>
    ''' Marked obsolete with the error flag set, so any call fails to compile and callers must use
    ''' Get_QuandoProfessorPodeFazerSumarioCargoProfessor.
    ''' </summary>
    <Obsolete("Usar Get_QuandoProfessorPodeFazerSumarioCargoProfessor", True)>
    Public Function Get_QuandoProfessorPodeFazerSumarioCargo(pkActividadeNaoLectiva As Integer, pkProfessor As Integer, pkturma As Integer, dataInicio As DateTime, dataTermo As DateTime, ignoraLimitacaoDatas As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns non-teaching activity slots for the professor who owns the given professor-activity
    ''' record. When the limit is not ignored, the window comes from
    ''' GetDatasMinMaxParaFazerSumarioNaoLetivo around Now. Slots whose start is in the occupied
    ''' list are skipped.
    ''' </summary>
    Public Function Get_QuandoProfessorPodeFazerSumarioCargoProfessor(pkProfessorActividadeNaoLectiva As Integer, pkProfessor As Integer, pkturma As Integer, dataInicio As DateTime, dataTermo As DateTime, ignoraLimitacaoDatas As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Dim toReturn As New List(Of DALDTOs.DTOCelulaHorario)
        Dim mintervaloInicio As DateTime = dataInicio
        Dim mintervalotermo As DateTime = dataTermo

        If Not ignoraLimitacaoDatas Then
            GetDatasMinMaxParaFazerSumarioNaoLetivo(mintervaloInicio, mintervalotermo, Now, anoLetivo)
        End If

        ' The occupied moments are computed per activity, professor and class within the window.
        Dim mlistOcupados As List(Of Date) = (New ProfessorService).Get_DatasETemposOcupadosNosCargosProfessorDentroDoIntervalo(mintervaloInicio, mintervalotermo, pkProfessorActividadeNaoLectiva, pkProfessor, pkturma)

        ' The activity record supplies both the owning professor and the activity type; the query
        ' uses that professor, not the pkProfessor argument.
        Dim mActividadeNaoLectiva As New InovarDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva(pkProfessorActividadeNaoLectiva)

        ' A slot matches when it points at this exact professor-activity, or when it has no
        ' professor-activity link and has the same activity type.
        Dim dt = MilaLia.Core.SQL.Q(BdItem.Ident,
DB.Select(Horario.Columns.Pk_Horario & " Pk_Horario",
            Horario.Columns.HoraInicio & " HoraInicio",
            Horario.Columns.HoraTermo & " HoraTermo",
            Horario.Columns.Dia & " Dia").From(Horario.Schema).BuildSqlStatement() & " WHERE " & Horario.Columns.Dia & " BETWEEN @de AND @ate AND " &
 Horario.Columns.Fk_Professor & " = @FkProfessor " & " AND (" &
 Horario.Columns.Fk_ProfessorActividadeNaoLectiva & " = @PkProfessorAtvNaoLetiva " & " OR (ISNULL(" & Horario.Columns.Fk_ProfessorActividadeNaoLectiva & ", 0) = 0 " & " AND " & Horario.Columns.Fk_ActividadeNaoLectiva & " = @FkActividadeNaoLectiva))" & " ORDER BY " & String.Join(", ", {Horario.Columns.Dia, Horario.Columns.HoraInicio}), MilaLia.Core.SQL.Parameter("de", mintervaloInicio.Date), MilaLia.Core.SQL.Parameter("ate", mintervalotermo.Date), MilaLia.Core.SQL.Parameter("FkProfessor", mActividadeNaoLectiva.Fk_Professor), MilaLia.Core.SQL.Parameter("PkProfessorAtvNaoLetiva", pkProfessorActividadeNaoLectiva), MilaLia.Core.SQL.Parameter("FkActividadeNaoLectiva", mActividadeNaoLectiva.Fk_ActividadeNaoLectiva))
        For Each row As DataRow In dt.Rows
            ' A null day or start time falls back to the defaults given to Try.
            Dim mDia = row.Try(Of Date)("Dia", Nothing)
            Dim mHoraInicio = row.Try("HoraInicio", "")
            ' The start moment is built with AddTime instead of parsing text, and is then looked
            ' up in the occupied list.
            Dim mDateTimeCheck = mDia.AddTime(mHoraInicio)
            If mlistOcupados.Contains(mDateTimeCheck) Then
                Continue For
            End If
            toReturn.Add(New DALDTOs.DTOCelulaHorario(row.Try(Of Integer)("Pk_Horario", 0), mDia, mHoraInicio, row.Try("HoraTermo")))
        Next
        Return toReturn
    End Function

    ''' <summary>
    ''' Convenience wrapper that counts both the start and the end offsets in working days only.
    ''' </summary>
    Public Sub UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer, inicioMinutos As Integer, inicioDias As Integer, fimMinutos As Integer, fimDias As Integer)
        UpdateDatasMinMaxParaFazerSumario(inicio, fim, data, anoLetivo, inicioMinutos, inicioDias, True, fimMinutos, fimDias, True)
    End Sub
    ''' <summary>
    ''' Loads the school year's holidays once and delegates, so both bounds are shifted using the
    ''' same holiday set.
    ''' </summary>
    Public Sub UpdateDatasMinMaxParaFazerSumario(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer, inicioMinutos As Integer, inicioDias As Integer, inicioDiasUteis As Boolean, fimMinutos As Integer, fimDias As Integer, fimDiasUteis As Boolean)
        Dim feriados = FeriadosService.DaFeriadosAnoLetivoGuardadosAsDictionary(anoLetivo)

        UpdateDatasMinMaxParaFazerSumario(inicio, fim, data, anoLetivo, inicioMinutos, inicioDias, inicioDiasUteis, fimMinutos, fimDias, fimDiasUteis, feriados)
    End Sub
    ''' <summary>
    ''' Moves inicio back and fim forward from the reference moment data, each by its minutes and
    ''' then its days. A bound whose minute and day offsets are both zero is left as the caller
    ''' passed it. data is passed by value, so resetting its time does not affect the caller.
    ''' </summary>
    Public Sub UpdateDatasMinMaxParaFazerSumario(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer, inicioMinutos As Integer, inicioDias As Integer, inicioDiasUteis As Boolean, fimMinutos As Integer, fimDias As Integer, fimDiasUteis As Boolean, feriados As Dictionary(Of DateTime, String))
        ' The reference day counts as non-teaching when IsWorkday rejects it for this holiday set.
        Dim mNaoLectivo = Not data.IsWorkday(feriados)

        'se for dia nao no letivo considero a data minima como ao inicio do dia (excluindo hh:mm)
        If mNaoLectivo AndAlso (inicioMinutos <> 0 OrElse inicioDias <> 0) Then
            ' Example: on a holiday at 14:30 with a start offset of minus one day, data becomes
            ' 00:00, so the start is one working day before midnight rather than before 14:30.
            data = New DateTime(data.Year, data.Month, data.Day, 0, 0, 0)
        End If

        ' Shifts from the possibly reset data; a working-day flag of True makes the shift skip
        ' non-working days and holidays.
        UpdateDataParaFazerSumario(inicio, data, inicioMinutos, inicioDias, inicioDiasUteis, feriados)

        'se for dia nao no letivo considero a data maxima como ao final do dia (excluindo hh:mm)
        If mNaoLectivo AndAlso (fimMinutos <> 0 OrElse fimDias <> 0) Then
            ' Applied after the start has been computed, so only the end is measured from 23:59 on
            ' the same day.
            data = New DateTime(data.Year, data.Month, data.Day, 23, 59, 0)
        End If

        UpdateDataParaFazerSumario(fim, data, fimMinutos, fimDias, fimDiasUteis, feriados)
    End Sub
    ''' <summary>
    ''' Adds minutes first and then days to a copy of data, both honouring diasUteis and the
    ''' holidays. The result is written to dataAlterar only when it differs from data, so zero
    ''' offsets keep the caller's value.
    ''' </summary>
    Private Sub UpdateDataParaFazerSumario(ByRef dataAlterar As DateTime, data As DateTime, minutos As Integer, dias As Integer, diasUteis As Boolean, feriados As Dictionary(Of DateTime, String))
        Dim mData = data
        If minutos <> 0 Then
            mData = mData.AddMinutes(minutos, diasUteis, feriados)
        End If
        If dias <> 0 Then
            mData = mData.AddWorkDays(dias, diasUteis, feriados)
        End If
        ' Example: with minutos 0 and dias 0, mData still equals data, so dataAlterar keeps its
        ' previous value; with dias -2, it becomes two working days before data.
        dataAlterar = If(data.CompareTo(mData) = 0, dataAlterar, mData)
    End Sub
    ''' <summary>
    ''' Builds the window for a regular lesson from the class and subject's configured before and
    ''' after times. antesDepoisInvertido decides which configured side limits the start and which
    ''' limits the end.
    ''' </summary>
    Public Sub GetDatasMinMaxParaFazerSumarioNormal(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer, edicao As Boolean, fkTurma As Integer, pkDisciplina As Integer, usaPontualidade As Boolean, antesDepoisInvertido As Boolean)
        Dim mservice As New TurmasConfiguracoesService
        ' The returned structure holds Antes and Depois minute and day counts, plus whether
        ' punctuality rules were applied.
        Dim mtempoEstipulado As TurmasConfiguracoesService.TempoEstipuladoSumario = mservice.ListarDiasEMinutosEstipuladosParaSumarios(edicao, fkTurma, pkDisciplina, usaPontualidade)
        Dim mDataFimReferenciaExtra As Date

        ' The reference end date is the class end when the class uses semesters; otherwise it is
        ' Fim3P from the class's extra evaluation data.
        Dim mConfigSemestre = Semestres.MomentosAvaliacaoHelper.GetConfigSeUsaSemestres(fkTurma, AppItem.Alunos)
        If (mConfigSemestre IsNot Nothing) Then
            Dim mInicioFimAno = Semestres.MomentosAvaliacaoHelper.GetInicioFimTurma(mConfigSemestre)
            mDataFimReferenciaExtra = mInicioFimAno.Item2.Date
        Else
            Dim mFimAno As New DadosExtraTurmaService
            Dim mDadosFim = mFimAno.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(fkTurma)
            mDataFimReferenciaExtra = mDadosFim.Fim3P.Date
        End If
        If antesDepoisInvertido Then
            ' When the side that will bound the end has no offsets and today is past the reference
            ' end date, fim is preset to tomorrow. The later update leaves a zero-offset bound
            ' unchanged, so this value survives.
            If mtempoEstipulado.Antes.Minutos = 0 AndAlso mtempoEstipulado.Antes.Dias = 0 And Now.Date > mDataFimReferenciaExtra Then
                fim = Now.AddDays(1)
            End If
            ' Inverted: the start goes back by Depois, in working days only when punctuality was
            ' not used, and the end goes forward by Antes in working days.
            UpdateDatasMinMaxParaFazerSumario(
                inicio, fim, data, anoLetivo,
                -mtempoEstipulado.Depois.Minutos, -mtempoEstipulado.Depois.Dias, Not mtempoEstipulado.UsouPontualidade,
                mtempoEstipulado.Antes.Minutos, mtempoEstipulado.Antes.Dias, True)
        Else
            ' Same tomorrow rule as above, checked against Depois because in this branch Depois
            ' bounds the end.
            If mtempoEstipulado.Depois.Minutos = 0 AndAlso mtempoEstipulado.Depois.Dias = 0 And Now.Date > mDataFimReferenciaExtra Then
                fim = Now.AddDays(1)
            End If
            ' Normal order: the start goes back by Antes in working days, and the end goes forward
            ' by Depois, in working days only when punctuality was not used.
            UpdateDatasMinMaxParaFazerSumario(
                inicio, fim, data, anoLetivo,
                -mtempoEstipulado.Antes.Minutos, -mtempoEstipulado.Antes.Dias, True,
                mtempoEstipulado.Depois.Minutos, mtempoEstipulado.Depois.Dias, Not mtempoEstipulado.UsouPontualidade)
        End If
    End Sub

    ''' <summary>
    ''' Symmetric window around data using the configured non-teaching minute and day maximums,
    ''' counted in working days on both sides.
    ''' </summary>
    Public Sub GetDatasMinMaxParaFazerSumarioNaoLetivo(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer)
        Dim configuracao As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(inicio, fim, data, anoLetivo, -configuracao.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, -configuracao.NumeroMaximoDiasParaFazerSumarioNaoLetivo, configuracao.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, configuracao.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
    End Sub
    ''' <summary>
    ''' Returns one shift's slots for a professor, class, subject, option group and subject type.
    ''' The result excludes slots outside the exact window, slots where students already have a
    ''' summary (when configured), and slots the professor checker rejects.
    ''' </summary>
    Public Function Get_QuandoProfessorPodeFazerSumario(pkProfessor As Integer, fkTurma As Integer, pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, turno As Integer, dataInicio As Date, dataTermo As Date, ignoraLimitacaoDatas As Boolean, fkTipoDisciplina As Integer, usaPontualidade As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Dim toReturn As New List(Of DALDTOs.DTOCelulaHorario)
        Dim mintervaloInicio As DateTime = dataInicio
        Dim mintervalotermo As DateTime = dataTermo

        ' Loaded unconditionally because the student-summary check below depends on its
        ' VeSeAlunoJaTemSumario flag.
        Dim config As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        If Not ignoraLimitacaoDatas Then
            ' Uses edicao False and the inverted before/after order, with Now as the reference.
            GetDatasMinMaxParaFazerSumarioNormal(mintervaloInicio, mintervalotermo, Now, anoLetivo, False, fkTurma, pkDisciplina, usaPontualidade, True)
        End If

        'Se a data inicio e termo não tiverem horas, coloca o inicio às 00:00:01 e o termo às 23:59:59
        If mintervaloInicio.Hour = 0 Then
            If mintervaloInicio.Minute = 0 Then
                If mintervaloInicio.Second = 0 Then
                    ' Relies on CStr of a midnight date giving only the date text; the result is
                    ' one second past midnight.
                    mintervaloInicio = DateTime.Parse(CStr(mintervaloInicio) & " 00:00:01")
                End If
            End If
        End If
        If mintervalotermo.Hour = 0 Then
            If mintervalotermo.Minute = 0 Then
                If mintervalotermo.Second = 0 Then
                    ' Example: 15/03 00:00:00 becomes 15/03 23:59:59, so a 14:00 slot on 15/03
                    ' passes the between check below.
                    mintervalotermo = DateTime.Parse(CStr(mintervalotermo) & " 23:59:59")
                End If
            End If
        End If

        '************ tratar a qui o caso de ter que poverificar alunos sumariados :)
        Dim mlistSumariados As New List(Of DTOAlunosSumariados)
        If config.VeSeAlunoJaTemSumario Then
            Dim turmaServce As New TurmaService
            ' The offer key is looked up from class, subject, group and shift and passed as a
            ' single-element array.
            Dim pkOferta As Integer = turmaServce.Get_PKOfertaTurno(fkTurma, pkDisciplina, fkGrupoOpcaoDisciplinar, turno)
            mlistSumariados = New SumariosService().GetAlunosSumariadosAMesmaAlturaNoIntervalo(mintervaloInicio, mintervalotermo, pkDisciplina, fkGrupoOpcaoDisciplinar, fkTipoDisciplina, {pkOferta}, Nothing).ToList()
        End If
        '****** termino

        Dim mUtilService As New GLOBAL_.UtilService

        ' Built once for the whole date range and queried per slot inside the loop.
        Dim mProfessorChecker As New EnsinoBasico.PresencasProfessor.ProfessorFaltasChecker(mintervaloInicio.Date, mintervalotermo.Date, pkProfessor)

        ' Selects every column because the per-slot check reads many fields of the row.
        ' ISNULL(...,0) lets a parameter of 0 match rows whose group or subject type is null.
        Using dt = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                                         DB.Select.From(Horario.Schema).BuildSqlStatement() &
                                          " WHERE " & mUtilService.SQLIsBetweenParam(Horario.Columns.Dia, "de", "ate") &
                                          " AND " & Horario.Columns.Fk_Professor & " = @pkProfessor " _
                                           & " AND " & Horario.Columns.Fk_Disciplina & " = @pkDisciplina" _
                                           & " AND ISNULL(" & Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) = @fkGrupoOpcaoDisciplinar " _
                                           & " AND " & Horario.Columns.Fk_Turma & " = @fkTurma " _
                                           & " AND " & Horario.Columns.NumeroTurno & " = @turno " _
                                           & " AND ISNULL(" & Horario.Columns.Fk_TipoDisciplina & ", 0) = @fkTipoDisciplina " _
                                           & " ORDER BY " & Horario.Columns.Dia & ", " & Horario.Columns.HoraInicio,
                 MilaLia.Core.SQL.Parameter("de", mintervaloInicio.Date),
                MilaLia.Core.SQL.Parameter("ate", mintervalotermo.Date),
                MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor),
                MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisciplina),
                                         MilaLia.Core.SQL.Parameter("fkGrupoOpcaoDisciplinar", fkGrupoOpcaoDisciplinar),
                                         MilaLia.Core.SQL.Parameter("fkTurma", fkTurma),
                                          MilaLia.Core.SQL.Parameter("turno", turno),
                MilaLia.Core.SQL.Parameter("fkTipoDisciplina", fkTipoDisciplina))
            For Each dp As DataRow In dt.Rows
                Dim mDia = CType(dp(Horario.Columns.Dia), Date)
                ' A null start or end time falls back to "00:00".
                Dim mHoraInicio = dp.Try(Horario.Columns.HoraInicio, "00:00")
                Dim mHoraTermo = dp.Try(Horario.Columns.HoraTermo, "00:00")


                Dim mDateTimeCheck = DateTime.Parse(mDia.To_ddmmyyyy_ZeroPadded & " " & mHoraInicio)
                ' The query matched whole days; this drops slots on the first or last day whose
                ' start falls outside the exact window.
                If Not mDateTimeCheck.IsBetween(mintervaloInicio, mintervalotermo) Then
                    Continue For
                End If

                ' Skips the slot when a listed student summary has the same day and the same
                ' start-time text; the list stays empty when the configuration check is off.
                If mlistSumariados.Any(Function(x) x.Dia = mDia AndAlso x.HoraInicio = mHoraInicio) Then
                    Continue For
                End If

                '****** Verifica se o professor dara falta ao aluno por ter um sumario na mesma altura. Apenas deixa admitir padrao se nao tever qual element, fk actividade nao letivo ? pk activ : pk disciplina; Eu sei que isto nao é lindo, mas meu deus, ja levamos uma verdadeira porrada de propriedades nesta verificao....
                Dim mIsValid = mProfessorChecker.GetIfTeacherCanDoSummary(mDia, mHoraInicio, mHoraTermo, dp.Try(Horario.Columns.Fk_Disciplina, 0), dp.Try(Horario.Columns.NumeroTurno, 0), dp.Try(Horario.Columns.Fk_Turma, 0), dp.Try(Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0), dp.Try(Horario.Columns.Fk_TipoDisciplina, 0), dp.Try(Horario.Columns.Fk_Professor, 0), dp.Try(Horario.Columns.GrupoApoio), dp.Try(Horario.Columns.Fk_ActividadeNaoLectiva, 0), AppItem.Alunos)

                ' Rows rejected by the checker are dropped, using the row's own field values, with
                ' 0 for null ones.
                If Not mIsValid Then
                    Continue For
                End If


                toReturn.Add(New DALDTOs.DTOCelulaHorario(dp.Try(Horario.Columns.Pk_Horario, 0), mDia, mHoraInicio, mHoraTermo))
            Next
        End Using

        Return toReturn
    End Function


    ''' <summary>
    ''' Runs the single-shift overload once per shift and concatenates the results in shift order;
    ''' an empty sequence yields an empty list. Each call recomputes its own window and runs its own
    ''' query, so a slot shared across shifts can appear more than once.
    ''' </summary>
    Public Function Get_QuandoProfessorPodeFazerSumario(pkProfessor As Integer, fkTurma As Integer, pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, turno As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date, ignoraLimitacaoDatas As Boolean, fkTipoDisciplina As Integer, usaPontualidade As Boolean, anoLetivo As Integer) As List(Of DALDTOs.DTOCelulaHorario)
        Dim toReturn As New List(Of DALDTOs.DTOCelulaHorario)
        For Each tr In turno
            toReturn.AddRange(Get_QuandoProfessorPodeFazerSumario(pkProfessor, fkTurma, pkDisciplina, fkGrupoOpcaoDisciplinar, tr, dataInicio, dataTermo, ignoraLimitacaoDatas, fkTipoDisciplina, usaPontualidade, anoLetivo))
        Next
        Return toReturn
    End Function
End Class
End Namespace
