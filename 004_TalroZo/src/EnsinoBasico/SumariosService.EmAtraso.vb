' Computes, for one teacher and a date range, the scheduled lessons whose summary is overdue:
' either not written or written but not signed. It also builds per-class numbering for joint
' summaries, and finds the summary keys that share a joint-summary hash. DaListaSumariosEmAtraso
' loads all its data in a few queries before the loop: offers, schedule rows, existing summaries,
' absences, extended limits and holidays. It then walks the schedule rows and matches each one in
' memory with DataTable.Select on the same column aliases. Class configuration is fetched lazily
' and cached per class for the duration of the loop.
Imports System.Web.UI
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Utilizadores
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.IdentityModel.Protocols.WSTrust
Imports MilaLia.Core.Extensions.Collections
Imports System.Collections.Generic
Imports System.ComponentModel.DataAnnotations
Imports System.Diagnostics.CodeAnalysis

Namespace EnsinoBasico
Partial Public Class SumariosService


    ''' <summary>
    ''' Returns one EventoEmFalta per schedule row with a discipline whose summary is missing
    ''' (NaoElaborado) or lacks this teacher's signature (NaoAssinado), and whose signature deadline
    ''' is already before Now. dataTermo is capped at Now for the schedule, summary and absence
    ''' queries, but the extended-limit lookup uses the uncapped dataTermo.
    ''' </summary>
    Public Function DaListaSumariosEmAtraso(ByVal idProfessor As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal AnoLectivo As Integer) As List(Of EventoEmFalta)

        ' The services are created once per call and reused for every schedule row in the loop.
        Dim utilServiceGlobal As New GLOBAL_.UtilService
        Dim servicoHorarios As New HorariosService
        Dim extraService As New DadosExtraTurmaService

        'Horário não faz sentido depois do dia de hoje
        Dim dataTermoMinima As DateTime = Enumerable.Min({Now, dataTermo})


        ' Offers for this teacher in the school year. Null option group and discipline type are
        ' folded to 0, so they compare equal to the 0 defaults read from schedule rows in the loop
        ' filter. The left join keeps matrices without a discipline-type correspondence.
        ' Inicio/Fim give the offer's validity window.
        Dim dtOfertas As DataTable = DB.Select("DISTINCT " & OfertaProfessor.Columns.Fk_Professor,
                                                  Turma.Columns.Pk_Turma,
                                                  MatrizCurricular.Columns.Fk_Disciplina,
                                                  "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS Fk_GrupoOpcaoDisciplinar",
                                                  "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) AS Fk_TipoDisciplina",
                                                  OfertaProfessor.Columns.Inicio,
                                                  OfertaProfessor.Columns.Fim,
                                                  "ISNULL(" & OfertaCurricular.Columns.ExcepcaoPontualidade & ", 0) as ExcepcaoPontualidade",
                                                  OfertaTurno.Columns.Numero).
                                       From(MatrizCurricular.Schema).
                                       InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                       InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                       InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                       InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                       LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                    Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).
                                   ExecuteDataSet.Tables(0)

        ' Schedule rows from the Ident database, limited to the capped date window, to rows with a
        ' class, to this teacher, and to origin app Galmelio (a null origin becomes 0). They are
        ' ordered by day and start time, so the result list comes out chronologically.
        Dim dtHorariosProfessor As DataTable = SQL.Q(BdItem.Ident, DALIDENT.DB.Select.From(DALIDENT.Horario.Schema).BuildSqlStatement _
                    & " WHERE " & utilServiceGlobal.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermoMinima") _
                    & " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_Turma & ", 0) > 0" _
                    & " AND " & DALIDENT.Horario.Columns.Fk_Professor & " = @idProfessor " _
                    & " AND ISNULL(" & DALIDENT.Horario.Columns.AplicacaoOrigem & ", 0) = @app " _
                    & " ORDER BY " & DALIDENT.Horario.Columns.Dia & ", " & DALIDENT.Horario.Columns.HoraInicio, _
                    SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermoMinima", dataTermoMinima.Date), SQL.Parameter("app", CInt(AppItem.Galmelio)), SQL.Parameter("idProfessor", idProfessor))

        ' Summaries written in the same window, inner-joined to their presence signatures filtered
        ' to this teacher. Dia is rendered as text with style 112, and the loop compares it as
        ' text against diaHorario.ToSqlDate. Every other key is null-folded to 0 or '' to match
        ' the loop filter values.
        Dim dtHorariosSumarios As DataTable = SQL.Q(BdItem.EnsinoBasico, DB.Select("ISNULL(" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0) TurmaId",
                                                                    "ISNULL(" & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & ", 0) DisciplinaId",
                                                                    "LEFT(CONVERT(VARCHAR, " & ProfessorSumario.DataSumarioColumn.QualifiedName & ", 112), 10) Dia",
                                                                    "ISNULL(" & ProfessorSumario.HoraInicioColumn.QualifiedName & ", '') HoraInicio",
                                                                    "ISNULL(" & ProfessorSumario.HoraTermoColumn.QualifiedName & ", '') HoraTermo",
                                                                    "ISNULL(" & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & ", 0) ProfessorId",
                                                                    "ISNULL(" & OfertaTurno.NumeroColumn.QualifiedName & ", 0) Turno",
                                                                    "ISNULL(" & MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) GrupoOpcaoId",
                                                                    "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & ", 0) TipoDisciplinaId",
                                                                    "ISNULL(" & ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & ", 0) ProfessorSumarioId").
                                                                    From(ProfessorSumario.Schema).
                                                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn).
                                                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                                                    LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                                                    InnerJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn).BuildSqlStatement _
                                                                    & " WHERE " & utilServiceGlobal.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermoMinima") _
                                                                    & " AND ISNULL(" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0) > 0" _
                                                                    & " AND " & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " = @idProfessor ",
                                                                    SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermoMinima", dataTermoMinima.Date), SQL.Parameter("idProfessor", idProfessor))

        ' Absences use the same column aliases (Dia, HoraInicio, TurmaId, etc.) as the summary
        ' table, so one filter shape serves both.
        Dim dtFaltas As DataTable = PresencasProfessor.PresencaService.ListarFaltasParaMonitorizacaoSumarios(dataInicio, dataTermoMinima, AppItem.Galmelio, idProfessor)


        'Novos limites
        Dim novosLimitesService As New NovosLimitesParaSumarioService
        ' Extended deadlines keyed by Fk_ProfessorSumario. When one matches a summary, it replaces
        ' the computed signature deadline.
        Dim novosLimites As List(Of NovosLimitesParaSumario) = novosLimitesService.GetLimitesDoProfessor(idProfessor, dataInicio, dataTermo)

        'feriados
        Dim hashFeriados As Dictionary(Of DateTime, String) = FeriadosService.DaFeriadosAnoLetivoGuardadosAsDictionary(AnoLectivo)

        ' Lookups are built only from ids that actually appear in the schedule, so each entity is
        ' loaded once, not per row.
        Dim disciplinas As Dictionary(Of Integer, Disciplina) = UtilService.HashDisciplinas(dtHorariosProfessor.Distinct(DALIDENT.Horario.Columns.Fk_Disciplina))
        Dim professores As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(dtHorariosProfessor.Distinct(DALIDENT.Horario.Columns.Fk_Professor))
        Dim turmas As Dictionary(Of Integer, Turma) = UtilService.HashTurma(dtHorariosProfessor.Distinct(DALIDENT.Horario.Columns.Fk_Turma))

        ' Second-level lookups use the year and school ids of the classes already loaded.
        Dim anosTurma As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar((From x In turmas Select x.Value.Fk_Ano))
        Dim escolasTurma As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento((From x In turmas Select x.Value.Fk_Escola))

        'dicionário com a configuração de cada turma
        Dim hashConfiguraçãoTurma As New Dictionary(Of Integer, DataStructRegular.ConfigTurmaSumario)

        ' Non-teaching activity names, used as the label when a row has no discipline.
        Dim disciplinasNaoLectiva As Dictionary(Of Integer, ActividadesNaoLectiva) = UtilService.HashActividadesNaoLectiva(dtHorariosProfessor.Distinct(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva))

        Dim eventosEmFalta As New List(Of EventoEmFalta)

        ' Each schedule row is one candidate event. The Continue For statements below drop rows
        ' that should not be reported.
        For Each rowHorarioProf As DataRow In dtHorariosProfessor.Rows
            'configuração da turma
            Dim diaHorario As Date = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1))
            Dim horaInicio As String = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.HoraInicio)
            Dim horatermo As String = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.HoraTermo)
            ' A default of 0 matches the ISNULL(..., 0) columns in the offer, summary and absence
            ' tables, so missing values still compare equal.
            Dim turmaId As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_Turma, 0)
            Dim disciplinaId As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_Disciplina, 0)
            Dim grupoOpcao As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim professorId As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_Professor, 0)
            Dim turno As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.NumeroTurno, 0)
            Dim tipoDisciplinaId As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0)
            Dim disciplinaNaoLectiva As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva, 0)

            ' Rows with a negative teacher id are ignored.
            If professorId < 0 Then Continue For
            ' The origin app is read again per row because it decides the skip below.
            Dim appOrigem As Integer = DataRows.Try(rowHorarioProf, DALIDENT.Horario.Columns.AplicacaoOrigem, 0)


            'se o horário foi gerado pelo Plugin efectivação de habilitações, então não faz sentido que os sumários estejam em falta.
            If appOrigem = AppItem.E360WsProxy Then Continue For

            '----------------evento de sumário fresco, é uma aula de uma determinada turma
            Dim rowOferta() As DataRow = dtOfertas.Select(
                            String.Join(" AND ",
                            {OfertaProfessor.Columns.Fk_Professor & " = " & professorId,
                             Turma.Columns.Pk_Turma & " = " & turmaId,
                             MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & grupoOpcao,
                             MatrizCurricular.Columns.Fk_Disciplina & " = " & disciplinaId,
                             CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & tipoDisciplinaId,
                             OfertaTurno.Columns.Numero & " = " & turno}))

            ' When matching offers exist but none covers the lesson day, the row is skipped. When
            ' no offer matches at all, the row continues with an empty rowOferta. Example: offer 2
            ' Jan to 31 Mar, lesson on 10 Apr gives Count 0, so it is skipped.
            If rowOferta.Length > 0 AndAlso rowOferta.Count(Function(x) CDate(x.Item("Inicio")) <= diaHorario AndAlso diaHorario <= CDate(x.Item("Fim"))) = 0 Then Continue For

            ' Each class's configuration is fetched once, on first use. Later rows for the same
            ' class read it from the dictionary.
            If Not hashConfiguraçãoTurma.ContainsKey(turmaId) Then
                Dim configTurma As DataStructRegular.ConfigTurmaSumario = extraService.Get(Of DataStructRegular.ConfigTurmaSumario)(turmaId)
                hashConfiguraçãoTurma(turmaId) = configTurma
            End If

            ' A fresh event is created per row. It is only added to the result after every check
            ' passes.
            Dim evento As New EventoEmFalta

            ' This flag does not mean an absence. Once set below, it marks the summary as pending
            ' (missing or unsigned).
            Dim professorFaltou As Boolean = False
            Dim dataHoraLimiteEscrita As DateTime
            Dim dataHoraLimiteAssinatura As DateTime

            'professor teve uma falta?
            Dim rowFaltas As DataRow() = dtFaltas.Select(
                                           String.Join(" AND ",
                                               {"Dia = '" & diaHorario.ToSqlDate & "'",
                                                          "HoraInicio = '" & horaInicio & "'",
                                                          "HoraTermo = '" & horatermo & "'",
                                                          "TurmaId = " & turmaId,
                                                          "DisciplinaId = " & disciplinaId,
                                                          "GrupoOpcaoId = " & grupoOpcao,
                                                          "ProfessorId = " & professorId,
                                                          "Turno = " & turno,
                                                          "TipoDisciplinaId = " & tipoDisciplinaId}))

            ' An absence matches only on all nine fields, including the exact HoraInicio/HoraTermo
            ' text. With an absence, no summary is owed.
            If rowFaltas.Length > 0 Then
                'Professor teve falta, não há sumário para fazer e o evento de sumário não vai engrossar a lista 
                Continue For
            End If
            ' The flag is still False here. This block decides whether the summary is missing or
            ' unsigned.
            If Not professorFaltou Then
                ' The summary lookup uses the same keys as the absence lookup except ProfessorId,
                ' which is checked separately below to tell an unsigned summary from a missing
                ' one.
                Dim rowSumarios As DataRow() = dtHorariosSumarios.Select(
                                                String.Join(" AND ",
                                                    {"Dia = '" & diaHorario.ToSqlDate & "'",
                                                            "HoraInicio = '" & horaInicio & "'",
                                                            "HoraTermo = '" & horatermo & "'",
                                                            "TurmaId = " & turmaId,
                                                            "DisciplinaId = " & disciplinaId,
                                                            "GrupoOpcaoId = " & grupoOpcao,
                                                            "Turno = " & turno,
                                                            "TipoDisciplinaId = " & tipoDisciplinaId}))

                ' No summary row for this lesson means it was never written.
                If rowSumarios.Length = 0 Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                    professorFaltou = True
                End If

                ' The first matching summary's key is kept and used to look up extended limits.
                If rowSumarios.Length > 0 Then evento.ProfessorSumarioId = CInt(rowSumarios(0).Item("ProfessorSumarioId"))

                ' A summary exists, but no signature row belongs to this teacher, so it is
                ' unsigned. ProfessorId is parsed from its text form.
                If Not professorFaltou AndAlso Not Array.Exists(rowSumarios, Function(p) Integer.Parse(p.Item("ProfessorId").ToString) = professorId) Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                    professorFaltou = True
                End If
            End If
            ' Events are built only for pending summaries of rows with a discipline.
            If professorFaltou AndAlso disciplinaId > 0 Then 'professor não teve falta,

                Try
                    ' The lesson start is added to the day. For example, "10:15" gives the day at
                    ' 10:15. Unparseable text falls back to midnight of that day.
                    dataHoraLimiteEscrita = diaHorario.Add(TimeSpan.Parse(horaInicio))
                Catch ex As Exception
                    dataHoraLimiteEscrita = diaHorario
                End Try

                Try
                    ' The lesson end is the base for the signature deadline, with the same
                    ' midnight fallback.
                    dataHoraLimiteAssinatura = diaHorario.Add(TimeSpan.Parse(horatermo))
                Catch ex As Exception
                    dataHoraLimiteAssinatura = diaHorario
                End Try

                ' If any matching offer has the punctuality exception, the class's punctuality
                ' minutes are used instead of the normal minutes.
                Dim teveExcepcaoPontualidade As Boolean = rowOferta.Any(Function(x) CInt(x("ExcepcaoPontualidade")) > 0)

                ' Extended limits for this event's summary key, if any.
                Dim limitesTemp = (From item As NovosLimitesParaSumario In novosLimites Where item.Fk_ProfessorSumario = evento.ProfessorSumarioId)
                If limitesTemp.Count > 0 Then
                    ' The first extended limit replaces the signature deadline outright. No
                    ' holiday or minute adjustment is applied to it.
                    dataHoraLimiteAssinatura = limitesTemp.FirstOrDefault.NovoLimite
                Else
                    ' The allowed minutes come from the cached class configuration chosen for this
                    ' row.
                    Dim numMinutosFazerSumario As Integer = If(teveExcepcaoPontualidade,
                                                           hashConfiguraçãoTurma(turmaId).NumMinutosFazerSumarioPontualidade,
                                                          hashConfiguraçãoTurma(turmaId).NumMinutosFazerSumario)
                    ' Zero allowed minutes means the class sets no deadline, so the lesson is
                    ' never reported.
                    If numMinutosFazerSumario = 0 Then Continue For

                    ' Passes the start, end, year, the negated minutes allowed before the lesson,
                    ' the allowed minutes after it and the holiday dictionary. The check below
                    ' reads dataHoraLimiteAssinatura as the final deadline.
                    servicoHorarios.UpdateDatasMinMaxParaFazerSumario(dataHoraLimiteEscrita, dataHoraLimiteAssinatura, dataHoraLimiteEscrita, AnoLectivo, -hashConfiguraçãoTurma(turmaId).NumMinutosFazerSumarioAntesDoTempo, 0, True, numMinutosFazerSumario, 0, True, hashFeriados)
                End If

                ' Only deadlines already passed are reported. Example: lesson ends 10:50, deadline
                ' computed 12:50, Now 11:30, so the row is skipped.
                If dataHoraLimiteAssinatura >= Now Then Continue For

                ' Every lookup falls back to an empty object, so a missing class, year, school or
                ' teacher gives blank fields instead of an exception.
                Dim turmaEvento As Turma = turmas.Try(turmaId, New Turma)
                ' The year and school are resolved through the class's Fk_Ano/Fk_Escola, which are
                ' 0 for the empty fallback class.
                Dim anoTurma As DALIDENT.NomeAnoEscolar = anosTurma.Try(turmaEvento.Fk_Ano, New DALIDENT.NomeAnoEscolar)
                Dim escolaTurma As DALIDENT.EscolasAgrupamento = escolasTurma.Try(turmaEvento.Fk_Escola, New DALIDENT.EscolasAgrupamento)
                Dim disciplinaEvento As Disciplina = disciplinas.Try(disciplinaId, New Disciplina)
                Dim actividadeNaoLectiva As ActividadesNaoLectiva = disciplinasNaoLectiva.Try(disciplinaNaoLectiva, New ActividadesNaoLectiva)

                ' The teacher name comes from the Ident lookup built from the schedule rows.
                Dim professorEvento As DALIDENT.Professor = professores.Try(professorId, New DALIDENT.Professor)

                Dim prof As String = professorEvento.Nome
                Dim disc As String = disciplinaEvento.NomeExtenso

                ' For rows without a discipline, the non-teaching activity name is used as the
                ' label.
                If disciplinaId = 0 Then disc = actividadeNaoLectiva.Actividade

                ' The event carries both the display names and the raw ids, so callers can group
                ' or link by id.
                evento.Ano = anoTurma.NomeAbreviadoParaTurma
                evento.AnoId = turmaEvento.Fk_Ano
                evento.Dia = diaHorario
                evento.Disciplina = disc
                evento.DisciplinaId = disciplinaId
                evento.Escola = escolaTurma.NomeEscola
                evento.EscolaId = turmaEvento.Fk_Escola
                evento.GrupoOpcaoId = grupoOpcao
                evento.HoraInicio = horaInicio
                evento.HoraTermo = horatermo
                evento.Professor = prof
                evento.ProfessorId = professorId
                evento.TipoDisciplinaId = tipoDisciplinaId
                evento.Turma = turmaEvento.Designacao
                evento.TurmaId = turmaId
                evento.Turno = turno
                ' Each appended event already has its Estado and, when a summary was found, its
                ' ProfessorSumarioId.
                eventosEmFalta.Add(evento)
            End If
        Next

        ' Events come out in the day/start-time order of the schedule query.
        Return eventosEmFalta
    End Function

    ''' <summary>
    ''' Dado uma lista de pares **Schedule, NumberPerAula** , dá o número de sumário, em **que aula leccionada** , 
    ''' a Aula varia por cada schedule . 
    ''' </summary>
    <SuppressMessage("Microsoft.Globalization", "CA1304")>
    <SuppressMessage("Microsoft.Globalization", "CA1309")>
    <SuppressMessage("Microsoft.Globalization", "CA1305")>
    Public Function GetNumeracoesSumariosConjuntos(turmas As List(Of Tuple(Of Integer, Integer)), dia As Date, horaInicio As String) As List(Of SumarioConjuntoNumeracao)
        ' Each entry pairs a class description with the next summary number for one offer shift.
        Dim numeracoes As New List(Of SumarioConjuntoNumeracao)

        ' Null or empty input returns an empty list without querying.
        If turmas Is Nothing OrElse Not turmas.Any Then Return numeracoes
        Dim servicoTurma As New TurmaService
        ' Item2 of each pair is used as an OfertaTurno key. Duplicates are removed before the IN
        ' query.
        Dim nTurmas As IEnumerable(Of Integer) = turmas.Select(Function(x) x.Item2).Distinct

        'Dicionario que contem o primeiro,segundo ..turnos pela ordem de "Numero"
        Dim datatableNumTurnos As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                                    OfertaTurno.Columns.Numero & " Numero").From(OfertaTurno.Schema).
                   Where(OfertaTurno.Columns.Pk_OfertaTurno).In(nTurmas).ExecuteDataSet.Tables(0)

        ' If none of the keys exist, an empty list is returned even when pairs were supplied.
        If datatableNumTurnos.Rows.Count = 0 Then Return numeracoes

        Dim DictionaryNumTurnos As New Dictionary(Of Integer, Integer)

        ' Builds the map from shift key to Numero, used for the "(Tn)" suffix.
        For Each row As DataRow In datatableNumTurnos.Rows
            ' Missing values default to 0 on both sides.
            DictionaryNumTurnos(row.Try("Pk_OfertaTurno", 0)) = row.Try("Numero", 0)
        Next

        'Para obter uma nova ordem do cálculo dos sumários
        For Each tupleOfertaTurno In turmas
            ' Each pair's number is computed from its own shift alone, at the given day and start
            ' time.
            Dim numero As Integer = DaNumeroSeguinteParaSumario(New List(Of Integer) From {tupleOfertaTurno.Item2}, dia,
                                                                horaInicio)


            ' Item1 of each pair is the class id used for the display name.
            Dim turmaTratada As String = servicoTurma.DaNomeTurmaComAno(tupleOfertaTurno.Item1)
            Dim numAula As String = ""

            ' Pairs whose shift key was not returned get no suffix.
            If DictionaryNumTurnos.ContainsKey(tupleOfertaTurno.Item2) Then
                ' For example, Numero 2 adds "  (T2)" after the class name.
                numAula = "  (T" & DictionaryNumTurnos(tupleOfertaTurno.Item2).ToString & ")"
            End If

            ' The description doubles as the sort key below.
            Dim descr As String = turmaTratada & numAula
            ' One entry is added per input pair, so duplicate pairs produce duplicate entries.
            numeracoes.Add(New SumarioConjuntoNumeracao() With {.Descricao = descr, .Numero = numero})
        Next


        ' The result is sorted by description, so entries for the same class sit together in shift
        ' order, e.g. "(T1)" before "(T2)".
        Return (From z In numeracoes
                                                     Order By z.Descricao).ToList


    End Function

    ''' <summary>
    ''' Dado um sumário conjunto devolve os PK do conjunto de Sumários afetados pela operação
    ''' </summary> 
    ''' <param name="hashSumario"></param>
    Public Function Get_PKProfessorSumarioAulaConjunta(ByVal hashSumario As String) As List(Of Integer)
        ' Selects every summary whose SumarioAulasConjuntas column equals the given hash. These
        ' are all the summaries of one joint lesson.
        Dim DtSumariosAulasConjuntas As DataTable = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).
                                 From(ProfessorSumario.Schema).
                                 Where(ProfessorSumario.Columns.SumarioAulasConjuntas).
                                 IsEqualTo(hashSumario).ExecuteDataSet.Tables(0)

        ' Keys are de-duplicated on the key column before being returned as a list.
        Dim RetDistinct = DtSumariosAulasConjuntas.Distinct(ProfessorSumario.Columns.Pk_ProfessorSumario)
        Return RetDistinct.ToList
    End Function

End Class
End Namespace
