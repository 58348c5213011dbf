' Collects log entries for deleted teacher activities in the vocational timetable and turns the
' raw ids inside each description into readable names. GetLog returns nothing unless the
' vocational subsystem is present. Otherwise it joins two sources: old rows from the Log table,
' selected by description text and creation date, and new entries from LogHorarioService, selected
' by the span of schedule dates they carry. Both sources pass their descriptions through
' ConvertePksEmTextos before the text filters run, so discipline, teacher, class and year filters
' are matched against names rather than ids. The three dictionaries cache name lookups for the
' lifetime of one instance, so repeated ids query the database only once.
Imports System.Text.RegularExpressions
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports dDalIdent = InovarDal.DALIDENT


Namespace EnsinoBasico.Log
Public Class ProfissionaLogCelulaApagadDoHorariol
    Implements ILogType

    ''' <summary>
    ''' Caches keyed by id and shared by DaTurma, DaDisciplina and DaProfessor. Once an id is stored
    ''' it is never looked up again, even if the stored name is empty.
    ''' </summary>
    Private dNomesTurmas As New Dictionary(Of Integer, String)
    Private dNomesDisciplinas As New Dictionary(Of Integer, String)
    Private dNomesProfessores As New Dictionary(Of Integer, String)

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ApagaAtividadeProfessorDoHorario
        End Get
    End Property

    ''' <summary>
    ''' Filter kinds this log type honours. The text filters are checked by the string overload of
    ''' VerificaSeAdicionaLog, and the date range by SQL for old rows and by the date overload for
    ''' new entries.
    ''' </summary>
    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return {API.Filtro.NomeProfessor, API.Filtro.Disciplina, API.Filtro.IntervaloDatas, API.Filtro.Turma, API.Filtro.AnoTurma}
        End Get
    End Property


    ''' <summary>
    ''' Old rows come first and new entries follow, with no sorting across the two groups.
    ''' </summary>
    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim result As New List(Of I)
        If Not SubSistema.TemProfissional(False) Then Return result

        result.AddRange(GetLogAntigos(query))
        result.AddRange(GetLogNovo(query))

        Return result
    End Function


    ''' <summary>
    ''' Old rows are found by the "Apagou horário do professor" text in the description. The date
    ''' bounds here compare the row's creation time, not the schedule dates.
    ''' </summary>
    Private Function GetLogAntigos(query As API.Data) As List(Of I)
        Dim result As New List(Of I)

        Dim qry = DAL.DB.Select.From(DAL.Log.Schema).BuildSqlStatement
        qry &= " Where (" & DAL.Log.Columns.Descricao & " like '%Apagou horário do professor%')"
        ' A year of 1900 or earlier means the bound is unset, so the clause is left out.
        If query.DataDe.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " >= @dataDe"
        If query.DataAte.Year > 1900 Then qry &= " AND " & DAL.Log.Columns.CreatedOn & " <= @dataAte"
        ' Both parameters are always passed, even when their clause was not added to the SQL.
        Dim dt = SQL.Q([Shared].BdItem.BDBEIRA_MODELO_PROFISSIONAL, qry, SQL.Parameter(Of String)("dataDe", query.DataDe.ToSqlDate), SQL.Parameter(Of String)("dataAte", query.DataAte.ToSqlDate))

        For Each dr As DataRow In dt.Rows
            Dim row = dr
            ' The description is converted before filtering, so a discipline filter such as "math"
            ' can match a row that stored only a numeric offer id.
            Dim desc = ConvertePksEmTextos(row.Try(Of String)(DAL.Log.Columns.Descricao, ""))
            If Not VerificaSeAdicionaLog(desc, query) Then Continue For

            Dim logDto As New HorarioDiaApagado.DTOLog With {
                .CreatedBy = row.Try(Of String)(DAL.Log.Columns.CreatedBy, ""),
                .CreatedOn = row.Try(Of Date)(DAL.Log.Columns.CreatedOn, Nothing),
                .IP = row.Try(Of String)(DAL.Log.Columns.Ip, ""),
                .Data = desc
            }

            result.Add(logDto)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Each new entry passes two checks. The first tests its schedule start and end dates against
    ''' the requested interval. The second applies the text filters to the converted description.
    ''' </summary>
    Private Function GetLogNovo(query As API.Data) As List(Of HorarioDiaApagado.DTOLog)
        Dim result As New List(Of HorarioDiaApagado.DTOLog)
        Dim servico As New DAL.Logs.LogHorarioService("", "")
        Dim tiposLogs = {"APAGOU HORÁRIOS PROFESSOR"}
        For Each tipoDeLog In tiposLogs
            For Each item In servico.GetLogWithDetails(tipoDeLog)
                If Not VerificaSeAdicionaLog(item, query) Then Continue For

                Dim infoDto As New HorarioDiaApagado.DTOLog With {
                    .CreatedBy = item.CreatedBy,
                    .CreatedOn = item.CreatedOn,
                    .IP = item.IP
                }

                Select Case item.Aplicacao
                    Case [Shared].AppItem.MILALIA_PROFISSIONAL

                        ' Only descriptions from the vocational application are converted, because
                        ' only their id layout is known to ConvertePksEmTextos.
                        infoDto.Data = ConvertePksEmTextos(item.Description)
                End Select

                ' Entries that are not MILALIA_PROFISSIONAL have no Data, so they pass only
                ' when no text filter is set.
                If VerificaSeAdicionaLog(infoDto.Data, query) Then result.Add(infoDto)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' An entry with neither DataInicio nor DataTermo always passes. Otherwise it passes when the
    ''' date IsMatch overload accepts it.
    ''' </summary>
    Private Function VerificaSeAdicionaLog(log As BriteRix.DALDTOs.Logs.LogHorarioItem, query As API.Data) As Boolean

        Dim temData = log.DataInicio.HasValue OrElse log.DataTermo.HasValue

        Dim qH = If(log.DataInicio.HasValue OrElse log.DataTermo.HasValue, IsMatch(query.DataDe, query.DataAte, log.DataInicio, log.DataTermo), True)

        Return (Not temData OrElse qH)
    End Function

    ''' <summary>
    ''' All four text filters must hold together. An empty filter counts as a match, so with no
    ''' filters set every description passes.
    ''' </summary>
    Private Function VerificaSeAdicionaLog(desc As String, query As API.Data) As Boolean
        Dim qDisc = IsMatch(query.Disciplina, desc)
        Dim qProf = IsMatch(query.NomeProfessor, desc)
        Dim qTurma = IsMatch(query.Turma, desc)
        Dim qAno = IsMatch(query.AnoTurma, desc)

        Return (qDisc AndAlso qProf <> False AndAlso qTurma <> False AndAlso qAno <> False)
    End Function

    ''' <summary>
    ''' Compares after NormComp2 normalises both sides, as a substring test. A blank filter always
    ''' matches, and a blank log text never matches a filter that is set.
    ''' </summary>
    Private Function IsMatch(query As String, log As String) As Boolean
        Dim hasFiltro = Not query.NullOrWhiteSpace
        Dim encontra = Function(text As String) Not text.NullOrWhiteSpace AndAlso text.NormComp2.Contains(query.NormComp2)
        Return (hasFiltro = False OrElse encontra(log))
    End Function

    ''' <summary>
    ''' Passes when the query lacks either bound, when either log date falls in the range, or when
    ''' the log span covers the range. For example, with a query from day 10 to day 20 and a log
    ''' from day 1 to day 25, neither log date is inside the range, but 1 &lt; 20 and 25 &gt; 10, so
    ''' the entry matches.
    ''' </summary>
    Private Function IsMatch(queryDe As Date, queryAte As Date, logDe As Date?, logAte As Date?) As Boolean
        Dim isMatchDe = queryDe.Year > 1900 AndAlso queryAte.Year > 1900
        Dim isBetween = Function(data As Date?) data.HasValue AndAlso data.Value.Date.IsBetween(queryDe.Date, queryAte.Date)
        Return (Not isMatchDe OrElse isBetween(logDe) OrElse isBetween(logAte)) OrElse (logDe.HasValue AndAlso logAte.HasValue AndAlso (logDe.Value.Date < queryAte.Date AndAlso logAte.Value.Date > queryDe.Date))
    End Function

    ''' <summary>
    ''' Descriptions put each id in parentheses one space after its keyword, as in "professor (12)".
    ''' The first pass swaps single ids for names according to the keyword in front of them. The
    ''' second pass handles a comma-separated list after "turno".
    ''' </summary>
    Private Function ConvertePksEmTextos(desc As String) As String
        ' Each position is the keyword index plus its length plus one space, which is where the
        ' opening parenthesis of that keyword's id is expected.
        Dim posProf = desc.ToLower.IndexOf("professor") + "professor".Length + 1
        Dim posTurma = desc.ToLower.IndexOf("turma") + "turma".Length + 1
        Dim posTurno = desc.ToLower.IndexOf("turno") + "turno".Length + 1

        ' This pattern matches only a single number in parentheses, so lists such as "(3, 5)" are
        ' left for the second pass.
        Dim regex = New Regex("\(\d+\)")
        Dim match = regex.Match(desc)

        Dim pkProf As String = ""
        Dim pkTurma As String = ""
        Dim pkTurno As String = ""

        ' Match indexes and these positions both refer to the original text; the running offset
        ' maps them onto desc as it is rewritten.
        Dim deslocamento = 0
        Dim trocaTurno = False
        While match.Success
            Dim parte = match.Value
            ' Each helper receives the match text by reference and replaces the id inside it, so
            ' parte ends up holding the name or an empty string.
            If match.Index = posProf Then
                pkProf = match.Value
                DaProfessor(pkProf, parte)
            ElseIf match.Index = posTurma Then
                pkTurma = match.Value
                DaTurma(pkTurma, parte)
            ElseIf match.Index = posTurno Then
                pkTurno = match.Value
                DaDisciplina(pkTurno, parte)
                Dim idTurno = 0
                ' A nonzero turno id was resolved to a discipline, so the wording "e turno" is
                ' changed to "e disciplina" after the loop.
                trocaTurno = Integer.TryParse(pkTurno.Replace("(", "").Replace(")", ""), idTurno) AndAlso idTurno <> 0
            End If

            ' Match indexes refer to the original text. For example, if "(12)" (4 characters)
            ' becomes a 10-character name, the offset grows by 6, and later matches are shifted by
            ' 6 when desc is edited.
            desc = desc.Remove(match.Index + deslocamento, match.Length).Insert(match.Index + deslocamento, parte)
            deslocamento += parte.Length - match.Length
            match = match.NextMatch
        End While
        If trocaTurno Then desc = desc.Replace("e turno", "e disciplina")

        ' The position is computed again on the rewritten text. It only passes the check when
        ' "turno" is found after the first character.
        posTurno = desc.ToLower.IndexOf("turno") + "turno".Length + 1
        If posTurno > "turno".Length + 1 Then
            regex = New Regex("\(\d+[, ?\d]*\)")
            match = regex.Match(desc)

            While match.Success
                If match.Index = posTurno Then
                    pkTurno = match.Value
                    Dim descTurnos = pkTurno
                    ' Each comma piece is resolved on its own. A piece that parses as 0 is
                    ' cleared, and any other piece becomes its discipline name.
                    Dim pecas = pkTurno.Split(","c)
                    For i = 0 To pecas.Length - 1
                        DaDisciplina(pecas(i), pecas(i))
                    Next
                    descTurnos = String.Join(",", pecas)

                    ' Removes leftover zero entries before the whole list text is replaced in the
                    ' description.
                    descTurnos = descTurnos.Replace(", 0", "").Replace(",0", "")
                    desc = desc.Replace(pkTurno, descTurnos)
                    desc = desc.Replace("e turno", "e disciplina")
                End If

                match = match.NextMatch
            End While
        End If

        Return desc

    End Function

    ''' <summary>
    ''' Replaces a class id with "Prof - " followed by the school-year name and the class name. Text
    ''' whose id parses to 0 is left unchanged.
    ''' </summary>
    Private Sub DaTurma(pkTurmaRaw As String, ByRef desc As String)
        Dim pkTurma = 0
        Integer.TryParse(pkTurmaRaw.Replace("(", "").Replace(")", ""), pkTurma)
        If pkTurma = 0 Then Exit Sub

        If Not dNomesTurmas.ContainsKey(pkTurma) Then
            Dim turma As New DAL.Turma(pkTurma)
            Dim ano As New dDalIdent.NomeAnoEscolar(turma.Fk_Ano)
            dNomesTurmas(pkTurma) = $"{ano.Designacao} {turma.Designacao}"
        End If

        Dim s = $"Prof - {dNomesTurmas.Try(pkTurma, "")}"
        desc = desc.Replace(pkTurmaRaw, s)
    End Sub

    ''' <summary>
    ''' An id of 0 is removed from the text. Any other id is replaced by the discipline's full name,
    ''' which is an empty string when no row is found.
    ''' </summary>
    Private Sub DaDisciplina(pkTurnoRaw As String, ByRef desc As String)
        Dim pkTurno = 0
        Integer.TryParse(pkTurnoRaw.Replace("(", "").Replace(")", ""), pkTurno)
        If pkTurno = 0 Then
            desc = desc.Replace(pkTurnoRaw, "")
            Exit Sub
        End If
        desc = desc.Replace("e turno", "e disciplina")

        If Not dNomesDisciplinas.ContainsKey(pkTurno) Then
            ' Follows the offer chain from turno to curricular offer, to distribution, to matrix,
            ' and finally to discipline, and reads the full discipline name.
            Dim nome As String = DAL.DB.Select(DAL.Disciplina.Columns.NomeExtenso).From(DAL.OfertaTurno.Schema).
                InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn).
                Where(DAL.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkTurno).
                ExecuteDataSet.Tables(0).FirstCell(Of String)("")
            dNomesDisciplinas(pkTurno) = nome
        End If
        desc = desc.Replace(pkTurnoRaw, dNomesDisciplinas.Try(pkTurno, ""))
    End Sub

    ''' <summary>
    ''' Replaces a teacher id with the teacher's name read from the identity database. The name is
    ''' cached the same way as the other lookups.
    ''' </summary>
    Private Sub DaProfessor(pkProfRaw As String, ByRef desc As String)
        Dim pkProf = 0
        Integer.TryParse(pkProfRaw.Replace("(", "").Replace(")", ""), pkProf)
        If pkProf = 0 Then Exit Sub

        If Not dNomesProfessores.ContainsKey(pkProf) Then
            dNomesProfessores(pkProf) = dDalIdent.DB.Select(dDalIdent.Professor.Columns.Nome).From(dDalIdent.Professor.Schema).
                Where(dDalIdent.Professor.Columns.Pk_Professor).IsEqualTo(pkProf).ExecuteScalar(Of String)
        End If

        desc = desc.Replace(pkProfRaw, dNomesProfessores.Try(pkProf, ""))
    End Sub
End Class
End Namespace
