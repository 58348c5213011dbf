' Builds the audit entries for deleted timetable slots in the professional subsystem, returning
' nothing when that subsystem is not active. GetLog reads stored log records under two fixed keys
' and filters each record on its summary fields (dates, teacher, class, class year). It then
' expands each matching record into one DTOLog per slot found in its JSON payload, or into a
' single summary entry when the payload holds no slots. Expanded entries are filtered a second
' time on their own slot data, so the query is applied at both levels.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico.Log.HorarioApagado
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.StringExt
Imports ServiceStack.Text

Namespace EnsinoBasico.Log
''' <summary>
''' Log type for deleted timetable entries, exposing its type tag, its supported filters and the
''' entry list built by GetLog.
''' </summary>
Public Class ProfissionalLogHorarioApagado
    Implements ILogType

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ApagaHorario
        End Get
    End Property

    ''' <summary>
    ''' The filters this log offers: teacher name, class year, class and a date range. These match
    ''' the query fields read by the matching helpers below.
    ''' </summary>
    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return New API.Filtro() {
                         API.Filtro.NomeProfessor,
                         API.Filtro.AnoTurma,
                         API.Filtro.Turma,
                         API.Filtro.IntervaloDatas}
        End Get
    End Property

    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim result As New List(Of I)
        ' Leaves the list empty when TemProfissional(False) is false, so no records are read.
        If (Not SubSistema.TemProfissional(False)) Then Return result

        Dim service As New BriteRix.DAL.Logs.LogHorarioService("", "")
        ' Both keys are read, and their results are appended in key order.
        Dim keys = {
                   "APAGOU HORÁRIO DIA - Janela de Disciplinas",
                   "APAGOU HORARIO EVENTO ENTRE DATAS"
                   }

        For Each key In keys
            For Each theLog In service.GetLogWithDetails(key)
                ' The first filter works on the record's summary fields only; slot-level filtering
                ' happens later inside ConverteLogProfissional.
                If (Not VerificaSeAdicionaLog(theLog, query)) Then Continue For

                Select Case theLog.Aplicacao
                    Case AppItem.EnsinoBasico
                        result.AddRange(ConverteLogProfissional(theLog, query))
                End Select
            Next
        Next
        Return result
    End Function

    Private Function ConverteLogProfissional(theLog As BriteRix.DALDTOs.Logs.LogHorarioItem, query As API.Data) As List(Of DTOLog)
        Dim result As New List(Of DTOLog)
        If (theLog.Aplicacao <> AppItem.EnsinoBasico) Then Return result

        ' The record's Obj is parsed with ServiceStack.Text's FromJson into the deleted slots.
        Dim horarios = CStr(theLog.Obj).FromJson(Of List(Of BriteRix.DAL.HorariosService.HorarioInovarAlunosParaLogs))()

        If (horarios.HasItems()) Then
            ' Class and option-group lookups are built once from all the slot ids, not per slot.
            Dim turmas = UtilService.HashTurmaProfissional(horarios.Select(Function(x) x.FK_Turma))
            Dim opcoes = UtilService.HashGrupoOpcaoDisciplinar(horarios.Select(Function(x) x.FK_GrupoOpcaoDisciplinar))

            For Each data As BriteRix.DAL.HorariosService.HorarioInovarAlunosParaLogs In horarios
                Dim item As New DTOLog With {
                    .CreatedBy = theLog.CreatedBy,
                    .CreatedOn = theLog.CreatedOn,
                    .IP = theLog.IP
                    }
                item.Data.OProfessor = New Log.HorarioApagado.DTO.Professor With {
                    .IdProfessor = data.FK_Professor,
                    .NomeProfessor = data.Professor
                    }
                item.Data.OHorario = New Log.HorarioApagado.DTO.Horario With {
                    .HoraInicio = data.HoraInicio,
                    .HoraTermo = data.HoraTermo,
                    .Dia = data.Dia,
                    .NumeroSala = data.FK_Sala,
                    .CreatedBy = data.CreatedBy,
                    .CreatedOn = data.CreatedOn,
                    .ModifiedBy = data.ModifiedBy,
                    .ModifiedOn = data.ModifiedOn
                    }
                ' A new Turma is passed to Try as the fallback value for ids missing from the
                ' lookup.
                Dim turma = turmas.Try(data.FK_Turma, New BriteRix.DAL.Turma)
                item.Data.ATurma = New Log.HorarioApagado.DTO.Turma With {
                    .IdTurma = data.FK_Turma,
                    .DesignacaoTurma = data.Turma,
                    .Ano = "Prof - " & data.Ano,
                    .IdAno = turma.Fk_Ano,
                    .AnoLectivo = turma.AnoLectivo
                    }
                Dim opcao = opcoes.Try(data.FK_GrupoOpcaoDisciplinar, New InovarDal.DALMISI.GrupoOpcaoDisciplinar)
                item.Data.ADisciplina = New Log.HorarioApagado.DTO.Disciplina With {
                    .IdDisciplina = data.FK_Disciplina,
                    .NomeDisciplina = data.DisciplinaExtenso,
                    .GrupoOpcaoDisciplinar = opcao.Abreviatura,
                    .IdGrupoOpcaoDisciplinar = data.FK_GrupoOpcaoDisciplinar,
                    .NumeroTurno = data.NumeroTurno
                    }
                ' Each expanded slot has to match the whole query on its own data, so a record can
                ' yield fewer entries than it has slots.
                If (VerificaSeAdicionaLog(item, query)) Then result.Add(item)
            Next
            Return result
        End If
        ' With no slots in the payload, one entry is built from the record's summary fields and
        ' added without a second filter, because the first filter already checked those same
        ' fields.
        Dim item2 As New DTOLog With {
            .CreatedBy = theLog.CreatedBy,
            .CreatedOn = theLog.CreatedOn,
            .IP = theLog.IP
            }
        If (Not String.IsNullOrWhiteSpace(theLog.Professor)) Then
            item2.Data.OProfessor = New Log.HorarioApagado.DTO.Professor With {
                .NomeProfessor = theLog.Professor
                }
        End If
        If (theLog.DataInicio.HasValue OrElse theLog.DataTermo.HasValue) Then
            item2.Data.OHorario = New Log.HorarioApagado.DTO.Horario With {
                    .HoraInicio = "00:00",
                    .HoraTermo = "00:00",
                    .Dia = If(Not theLog.DataInicio.HasValue, theLog.DataTermo.Value, theLog.DataInicio.Value)}
        End If
        If (Not String.IsNullOrWhiteSpace(theLog.Turma) OrElse Not String.IsNullOrWhiteSpace(theLog.AnoTurma)) Then
            item2.Data.ATurma = New Log.HorarioApagado.DTO.Turma With {
                .DesignacaoTurma = theLog.Turma,
                .Ano = If(String.IsNullOrWhiteSpace(theLog.AnoTurma), "", "Prof - " & theLog.AnoTurma)
                }
        End If
        result.Add(item2)
        Return result
    End Function

    Private Function VerificaSeAdicionaLog(log As BriteRix.DALDTOs.Logs.LogHorarioItem, query As API.Data) As Boolean
        ' A record with no dates, teacher, class or class year always passes, whatever the query.
        ' Its slots are then filtered individually.
        Dim querySemDatas = (Not log.DataInicio.HasValue) AndAlso (Not log.DataTermo.HasValue) AndAlso
            (String.IsNullOrWhiteSpace(log.Professor)) AndAlso (String.IsNullOrWhiteSpace(log.Turma)) AndAlso
            (String.IsNullOrWhiteSpace(log.AnoTurma))
        ' A record with neither date set counts as a date match; otherwise its range is compared
        ' with the query range.
        Dim isMatchDatas = If(Not log.DataInicio.HasValue AndAlso Not log.DataTermo.HasValue, True, IsMatch(query.DataDe, query.DataAte, log.DataInicio, log.DataTermo))
        Dim isMatchProfessor = IsMatch(query.NomeProfessor, log.Professor)
        Dim isMatchTurma = IsMatch(query.Turma, log.Turma)
        Dim isMatchAnoTurma = IsMatch(query.AnoTurma, log.AnoTurma)

        Return If(querySemDatas,
            True,
            (isMatchDatas AndAlso isMatchProfessor AndAlso isMatchTurma AndAlso isMatchAnoTurma))
    End Function

    Private Function VerificaSeAdicionaLog(log As DTOLog, query As API.Data) As Boolean
        ' Only the slot day is checked, with Nothing as the end date, so the overlap branch of the
        ' date IsMatch never applies here.
        Dim isMatchDatas = IsMatch(query.DataDe, query.DataAte, log.Data.OHorario.Dia, Nothing)
        Dim isMatchProfessor = IsMatch(query.NomeProfessor, log.Data.OProfessor.NomeProfessor)
        Dim isMatchTurma = IsMatch(query.Turma, log.Data.ATurma.DesignacaoTurma)
        Dim isMatchAnoTurma = IsMatch(query.AnoTurma, log.Data.ATurma.Ano)

        Return (isMatchDatas AndAlso isMatchProfessor AndAlso isMatchTurma AndAlso isMatchAnoTurma)
    End Function

    ''' <summary>
    ''' An empty query always matches. Otherwise the log text must be non-blank and, after both
    ''' sides go through NormComp2, must contain the query text.
    ''' </summary>
    Private Function IsMatch(query As String, log As String) As Boolean
        Dim isQueryDefined = Not query.NullOrWhiteSpace
        Dim containsText As Func(Of String, Boolean) = Function(text) Not text.NullOrWhiteSpace() AndAlso text.NormComp2().Contains(query.NormComp2())

        Return (isQueryDefined AndAlso containsText(log)) OrElse Not isQueryDefined
    End Function

    Private Function IsMatch(queryDe As Date, queryAte As Date, logDe As Date?, logAte As Date?) As Boolean
        ' Both bounds must have a year after 1900 for the date filter to apply; if either is at
        ' the default, every log matches. A log matches when either of its dates IsBetween the
        ' bounds, or when both dates are set and the ranges overlap strictly. Example: query 10–20
        ' and log 5–25; neither end is between, but 5 < 20 and 25 > 10, so it matches.
        Dim areDatesDefined = queryDe.Year > 1900 AndAlso queryAte.Year > 1900
        Dim isBetween As Func(Of Date?, Boolean) = Function(data) data.HasValue AndAlso data.Value.Date.IsBetween(queryDe.Date, queryAte.Date)

        Return (areDatesDefined AndAlso (isBetween(logDe) OrElse isBetween(logAte) OrElse
            (logDe.HasValue AndAlso logAte.HasValue AndAlso
            (logDe.Value.Date < queryAte.Date AndAlso logAte.Value.Date > queryDe.Date)))) OrElse
            Not areDatesDefined
    End Function

    Private Function TemFiltros(query As API.Data) As Boolean
        Dim datasFiltro = query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900
        Dim professorFiltro = Not String.IsNullOrWhiteSpace(query.NomeProfessor)
        Dim turmaFiltro = Not String.IsNullOrWhiteSpace(query.Turma)
        Dim anoTurmaFiltro = Not String.IsNullOrWhiteSpace(query.AnoTurma)

        ' Returns True when any of the four filters is set; a date filter only counts when both
        ' bounds pass the year-1900 check.
        Return If(Not datasFiltro AndAlso Not professorFiltro AndAlso Not turmaFiltro, anoTurmaFiltro, True)
    End Function
End Class
End Namespace
