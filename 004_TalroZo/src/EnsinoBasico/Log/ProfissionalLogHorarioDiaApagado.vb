' Gathers log entries for deleted timetable days in the vocational subsystem and rewrites class
' ids as class names. GetLog joins three sources. The first is old Log rows typed "APAGOU HORARIO
' A PARTIR DE". The second is old rows whose description reports that a day or lesson was deleted.
' The third is new entries from LogHorarioService for four log types. Old rows are bounded by
' creation date in SQL. New entries are bounded by their own schedule start and end dates. The
' dNomesTurmas cache is shared by both conversion functions for one instance.
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports dDalIdent = InovarDal.DALIDENT

Namespace EnsinoBasico.Log
Public Class ProfissionalLogHorarioDiaApagado
    Implements ILogType

    ''' <summary>
    ''' Class names keyed by class id, filled by ConvertePkEmTurma_Desde and ConvertePkEmTurma_Dia.
    ''' </summary>
    Private dNomesTurmas As New Dictionary(Of Integer, String)

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ApagaDiaHorario
        End Get
    End Property

    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return {API.Filtro.IntervaloDatas}
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty list when the vocational subsystem is absent. The three sources are
    ''' appended in order without sorting.
    ''' </summary>
    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim result As New List(Of I)
        If Not SubSistema.TemProfissional(False) Then Return result

        result.AddRange(GetLogAntigoDesde(query))
        result.AddRange(GetLogAntigoDia(query))
        result.AddRange(GetLogNovo(query))

        Return result
    End Function

    Private Function GetLogAntigoDesde(query As API.Data) As List(Of HorarioDiaApagado.DTOLog)
        Dim result As New List(Of HorarioDiaApagado.DTOLog)

        Dim qry = DAL.DB.Select.From(DAL.Log.Schema).BuildSqlStatement
        ' Unlike the other old query, this one matches the Tipo column rather than the
        ' description.
        qry &= " Where (" & DAL.Log.Columns.Tipo & " like '%APAGOU HORARIO A PARTIR DE%') "
        If query.DataDe.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " >= @dataDe"
        If query.DataAte.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " <= @dataAte"
        Dim dt = SQL.Q([Shared].BdItem.BDBEIRA_MODELO_PROFISSIONAL, qry, SQL.Parameter(Of String)("dataDe", query.DataDe.ToSqlDate), SQL.Parameter(Of String)("dataAte", query.DataAte.ToSqlDate))
        For Each dr As DataRow In dt.Rows
            Dim row = dr
            Dim descricaoCompleta = row.Try(Of String)(DAL.Log.Columns.Descricao, "")
            ' The id begins one character after "pkturma:" and ends at the first "de". For
            ' example, in "PKTurma: 42 de ..." the start is 9 and the end is 12, which gives "42 "
            ' and then "42".
            Dim pkinip = descricaoCompleta.ToLower.IndexOf("pkturma") + "pkturma:".Length + 1
            Dim pkendp = descricaoCompleta.ToLower.IndexOf("de")
            Dim pk = descricaoCompleta.Substring(pkinip, pkendp - pkinip).Replace(" ", "")
            Dim pkTurma As Integer = 0
            Integer.TryParse(pk, pkTurma)
            If pkTurma = 0 Then Continue For

            ' These rows build the class and school-year objects directly for each row, without
            ' using the dNomesTurmas cache.
            Dim turma As New DAL.Turma(pkTurma)
            Dim ano As New dDalIdent.NomeAnoEscolar(turma.Fk_Ano)

            Dim logDto As New HorarioDiaApagado.DTOLog With {
                .CreatedBy = row.Try(Of String)(DAL.Log.Columns.CreatedBy, ""),
                .CreatedOn = row.Try(Of Date)(DAL.Log.Columns.CreatedOn, Nothing),
                .IP = row.Try(Of String)(DAL.Log.Columns.Ip, "")
            }
            logDto.Data = descricaoCompleta.Replace("PKTurma:", $" o horário da turma: Prof - {ano.Designacao} {turma.Designacao}")
            result.Add(logDto)
        Next

        Return result
    End Function

    Private Function GetLogAntigoDia(query As API.Data) As List(Of HorarioDiaApagado.DTOLog)
        Dim result As New List(Of HorarioDiaApagado.DTOLog)

        Dim qry = DAL.DB.Select.From(DAL.Log.Schema).BuildSqlStatement
        ' Matches both accented and unaccented spellings of the day-deletion text, as well as the
        ' lesson-deletion wording.
        qry &= " Where (" & DAL.Log.Columns.Descricao & " like '%Apagou Horário do dia%' OR " & DAL.Log.Columns.Descricao & " like '%Apagou Horario do dia%' OR " & DAL.Log.Columns.Descricao & " like '%Utilizador apagou a aula do dia%') "
        If query.DataDe.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " >= @dataDe"
        If query.DataAte.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " <= @dataAte"
        Dim dt = SQL.Q([Shared].BdItem.BDBEIRA_MODELO_PROFISSIONAL, qry, SQL.Parameter(Of String)("dataDe", query.DataDe.ToSqlDate), SQL.Parameter(Of String)("dataAte", query.DataAte.ToSqlDate))
        For Each dr As DataRow In dt.Rows
            Dim row = dr
            Dim dataStr = ConvertePkEmTurma_Dia(row.Try(Of String)(DAL.Log.Columns.Descricao, ""))
            ' Rows with no resolvable class id come back as an empty string and are skipped.
            If String.IsNullOrWhiteSpace(dataStr) Then Continue For
            Dim logDto As New HorarioDiaApagado.DTOLog With {
                .CreatedBy = row.Try(Of String)(DAL.Log.Columns.CreatedBy, ""),
                .CreatedOn = row.Try(Of Date)(DAL.Log.Columns.CreatedOn, Nothing),
                .IP = row.Try(Of String)(DAL.Log.Columns.Ip, ""),
                .Data = dataStr
            }

            result.Add(logDto)
        Next

        Return result
    End Function

    Private Function GetLogNovo(query As API.Data) As List(Of HorarioDiaApagado.DTOLog)
        Dim result As New List(Of HorarioDiaApagado.DTOLog)
        Dim servico As New DAL.Logs.LogHorarioService("", "")
        ' The two "A PARTIR DE" and "SEMANAS ALTERNADAS" types share the "PKTurma:" layout. "DIA"
        ' uses the layout handled by ConvertePkEmTurma_Dia, and "AUXILIO" keeps its raw
        ' description.
        Dim tiposLogs = {"APAGOU HORARIO A PARTIR DE", "APAGOU HORARIO SEMANAS ALTERNADAS", "APAGOU HORÁRIOS DIA", "APAGOU HORÁRIOS AUXILIO"}
        For Each tipoDeLog In tiposLogs
            For Each item In servico.GetLogWithDetails(tipoDeLog)
                ' Only the date span is checked here, because IntervaloDatas is the only filter
                ' this type declares.
                If Not VerificaSeAdicionaLog(item, query) Then Continue For

                Dim infoDto As New HorarioDiaApagado.DTOLog With {
                    .CreatedBy = item.CreatedBy,
                    .CreatedOn = item.CreatedOn,
                    .IP = item.IP
                }

                ' Only MILALIA_PROFISSIONAL entries get Data filled. Entries from other
                ' applications keep the default.
                Select Case item.Aplicacao
                    Case [Shared].AppItem.MILALIA_PROFISSIONAL

                        Select Case tipoDeLog
                            Case "APAGOU HORARIO A PARTIR DE", "APAGOU HORARIO SEMANAS ALTERNADAS"
                                infoDto.Data = ConvertePkEmTurma_Desde(item.Description)
                            Case "APAGOU HORÁRIOS DIA"
                                ' If no class id is found, Data becomes an empty string, but the
                                ' entry is still added.
                                infoDto.Data = ConvertePkEmTurma_Dia(item.Description)
                            Case Else
                                infoDto.Data = item.Description
                        End Select


                End Select

                result.Add(infoDto)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Entries with neither start nor end date always pass. Otherwise the date IsMatch overload
    ''' decides.
    ''' </summary>
    Private Function VerificaSeAdicionaLog(log As BriteRix.DALDTOs.Logs.LogHorarioItem, query As API.Data) As Boolean

        Dim temData = log.DataInicio.HasValue OrElse log.DataTermo.HasValue

        Dim qH = If(log.DataInicio.HasValue OrElse log.DataTermo.HasValue, IsMatch(query.DataDe, query.DataAte, log.DataInicio, log.DataTermo), True)

        Return (Not temData OrElse qH)
    End Function

    ''' <summary>
    ''' Accepts when the query lacks a bound, when either log date is in range, or when the log span
    ''' encloses the query range with strict comparisons at both ends.
    ''' </summary>
    Private Function IsMatch(queryDe As Date, queryAte As Date, logDe As Date?, logAte As Date?) As Boolean
        Dim isMatchDe = queryDe.Year > 1900 AndAlso queryAte.Year > 1900
        Dim isBetween = Function(data As Date?) data.HasValue AndAlso data.Value.Date.IsBetween(queryDe.Date, queryAte.Date)
        Return (Not isMatchDe OrElse isBetween(logDe) OrElse isBetween(logAte)) OrElse (logDe.HasValue AndAlso logAte.HasValue AndAlso (logDe.Value.Date < queryAte.Date AndAlso logAte.Value.Date > queryDe.Date))
    End Function

    ''' <summary>
    ''' Same id extraction as the old "desde" rows, but names are cached. The "PKTurma:" label is
    ''' replaced case-sensitively, so a label written in other casing is left as it is.
    ''' </summary>
    Private Function ConvertePkEmTurma_Desde(desc As String) As String
        Dim pkinip = desc.ToLower.IndexOf("pkturma") + "pkturma:".Length + 1
        Dim pkendp = desc.ToLower.IndexOf("de")
        Dim pk = desc.Substring(pkinip, pkendp - pkinip).Replace(" ", "")
        Dim pkTurma As Integer = 0
        Integer.TryParse(pk, pkTurma)

        If pkTurma = 0 Then Return ""

        If Not dNomesTurmas.ContainsKey(pkTurma) Then
            Dim turma As New DAL.Turma(pkTurma)
            Dim ano As New dDalIdent.NomeAnoEscolar(turma.Fk_Ano)

            dNomesTurmas(pkTurma) = $"{ano.Designacao} {turma.Designacao}"
        End If

        Return desc.Replace("PKTurma:", $" o horário da turma: Prof - {dNomesTurmas.Try(pkTurma, "")}")
    End Function

    ''' <summary>
    ''' Reads the class id after "turma" plus one space. pieces(1) holds the id, either as "(42)" or
    ''' as "42 com ...". The result keeps pieces(0) and appends the class name in place of
    ''' everything that follows.
    ''' </summary>
    Private Function ConvertePkEmTurma_Dia(desc As String) As String
        Dim pkinip = desc.ToLower.IndexOf("turma") + "turma".Length + 1
        Dim pieces = desc.SplitIntoLengths(pkinip)
        Dim pkTurma As Integer = 0
        Dim divider = pieces(1).IndexOf(")")
        Dim ptext As String = ""
        ' Without a closing parenthesis, the id ends one character before "com". For example, "42
        ' com" gives IndexOf 3, so Substring(0, 2) is "42".
        If divider = -1 Then
            divider = pieces(1).ToLower.IndexOf("com")
            ptext = pieces(1).Substring(0, divider - 1)
        Else
            ptext = pieces(1).Substring(1, divider - 1)
        End If

        Integer.TryParse(ptext, pkTurma)

        If pkTurma = 0 Then Return ""


        If Not dNomesTurmas.ContainsKey(pkTurma) Then
            Dim turma As New DAL.Turma(pkTurma)
            Dim ano As New dDalIdent.NomeAnoEscolar(turma.Fk_Ano)

            dNomesTurmas(pkTurma) = $"{ano.Designacao} {turma.Designacao}"
        End If

        ' Midnight time stamps are removed from the leading text, so a date printed with
        ' "00:00:00" shows as the date alone.
        Return pieces(0).ToString.Replace("00:00:00", "") & "Prof - " & dNomesTurmas(pkTurma)
    End Function


End Class
End Namespace
