Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports Telerik.Reporting
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports TalroZo.Municipios.MunicipioAECService
Imports MilaLia.Core.SQL
Imports InovarDal.DALIDENT
Imports TalroZo.SharedServices.UtilitiesService
Imports System.Data.SqlClient
Imports TalroZo.Municipios
Imports TalroZo.SharedServices

Namespace EnsinoBasico.Impressao
Public Class EB216
    Public Function Imprime(idProfessor As Integer, mes As Integer, mesDesignacao As String, idDisc As Integer, disciplina As String, anoCivilDoMes As Integer, anoLetivo As Integer, orgaoGestao As String, nomeOrgaoGestao As String) As Telerik.Reporting.Report

        ' The report covers exactly one calendar month, from day 1 to its last day. For example,
        ' February 2024 runs from the 1st to the 29th.
        Dim Inicio = New DateTime(anoCivilDoMes, mes, 1)
        Dim Termo = Inicio.AddMonths(1).AddDays(-1)

        ' The dictionary indexer throws KeyNotFoundException if the professor is not returned for
        ' this id.
        Dim dictProfessores As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(New List(Of Integer) From {idProfessor})
        Dim p As DALIDENT.Professor = dictProfessores(idProfessor)

        Dim formula As New Relatorios.Alunos.EB216.Formula
        formula.Mes = mesDesignacao.ToUpper
        formula.NomeProfessor = p.Nome
        formula.NomeAbrvProfessor = p.NomeReduzido
        formula.OrgaoGestao = orgaoGestao
        formula.NomeOrgaoGestao = nomeOrgaoGestao
        formula.Disciplina = disciplina

        ' The grid has its own query, without the school-year and professor-id checks of GetDados,
        ' so it can show classes that have no line in the day table.
        Dim s = GetHorario(idProfessor, idDisc, Inicio, Termo)

        formula.Horario = s.Item1
        formula.Tabelas = s.Item2

        Dim dadosTurma = GetDados(Inicio, Termo, anoLetivo, idProfessor, idDisc)

        formula.Dados = dadosTurma
        ' The overall total is added up from the per-class "XhMM" strings produced by
        ' GetTotalHorasLinha.
        formula.TotalHoras = GetTotalHoras(dadosTurma.Select(Function(x) x.TotalHoras).ToList)

        Dim relatorio As New Relatorios.Alunos.EB216.RelatorioEB216
        relatorio.SetToReport(formula)

        Return relatorio
    End Function

    Private Function GetDados(dataInicio As Date, dataTermo As Date, anoLetivo As Integer, idProfessor As Integer, idDisc As Integer) As List(Of Relatorios.Alunos.EB216.Formula.DadosTurma)
        Dim util As New GLOBAL_.UtilService
        Dim lista As New List(Of Relatorios.Alunos.EB216.Formula.DadosTurma)
        Dim dictDadosTurma As New Dictionary(Of String, Relatorios.Alunos.EB216.Formula.DadosTurma)

        Dim dictHorasLinhas As New Dictionary(Of String, List(Of Tuple(Of DateTime, DateTime)))

        Dim qHorarios As String = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Dia,
                                            DALIDENT.Horario.Columns.HoraInicio,
                                            DALIDENT.Horario.Columns.HoraTermo,
                                            DALIDENT.Horario.Columns.Fk_Turma,
                                            DALIDENT.Horario.Columns.Fk_Disciplina,
                                            DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar,
                                            DALIDENT.Horario.Columns.Fk_Professor,
                                            DALIDENT.Horario.Columns.NumeroTurno,
                                            DALIDENT.Horario.Columns.Fk_TipoDisciplina,
                                            DALIDENT.Horario.Columns.AplicacaoOrigem) _
            .From(DALIDENT.Horario.Schema) _
            .BuildSqlStatement() + _
                " WHERE " + util.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva + ", 0) = 0" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.GrupoApoio + ", '') = ''" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_Turma + ", 0) > 0" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.AplicacaoOrigem + ", 0) = @app" + _
                " AND " + DALIDENT.Horario.Columns.Fk_Professor + " = @idProfessor" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_Disciplina + ", 0) = @idDisc"

        Dim horarios As DataTable = Q(BdItem.IDENT, qHorarios, Parameter(Of Date)("dataInicio", dataInicio), New SqlParameter() {Parameter(Of Date)("dataTermo", dataTermo), Parameter(Of Integer)("app", AppItem.ENSINOBASICO), Parameter(Of Integer)("idProfessor", idProfessor), Parameter(Of Integer)("idDisc", idDisc)})

        Dim lstTurmas As List(Of Integer) = horarios.Distinct(DALIDENT.Horario.Columns.Fk_Turma)
        Dim lstDisciplinas As List(Of Integer) = horarios.Distinct(DALIDENT.Horario.Columns.Fk_Disciplina)

        ' ProfessorId and the other keys are wrapped in ISNULL(...,0) so the DataTable.Select
        ' filters below can compare them with plain integers.
        Dim query As String = DALENSINOBASICO.DB.Select("ISNULL(" + ProfessorSumario.Fk_TurmaColumn.QualifiedName + ", 0) TurmaId",
                                             "ISNULL(" + ProfessorSumario.Fk_DisciplinaColumn.QualifiedName + ", 0) DisciplinaId",
                                             "LEFT(CONVERT(VARCHAR, " + ProfessorSumario.DataSumarioColumn.QualifiedName + ", 112), 10) Dia",
                                             "ISNULL(" + ProfessorSumario.HoraInicioColumn.QualifiedName + ", '') HoraInicio",
                                             "ISNULL(" + ProfessorSumario.HoraTermoColumn.QualifiedName + ", '') HoraTermo",
                                             "ISNULL(" + ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName + ", 0) ProfessorId",
                                             "ISNULL(" + OfertaTurno.NumeroColumn.QualifiedName + ", 0) Turno",
                                             "ISNULL(" + MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName + ", 0) GrupoOpcaoId",
                                             "ISNULL(" + CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName + ", 0) TipoDisciplinaId") _
                                     .From(ProfessorSumario.Schema) _
                                     .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                     .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                     .LeftOuterJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn) _
                                     .BuildSqlStatement() + _
                                     " WHERE " + util.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermo") + _
                                        " AND ISNULL(" + ProfessorSumario.Fk_TurmaColumn.QualifiedName + ", 0) > 0"

        ' The IN filter is added only when the timetable returned classes, because an empty IN
        ' list is not valid SQL. With no timetable rows, every summary in the range is loaded, but
        ' none of them is looked up.
        If lstTurmas.Any Then
            query += String.Format(" AND ({0} Is Not NUll AND {0} IN ({1}))", ProfessorSumario.Fk_TurmaColumn.QualifiedName, lstTurmas.ToCsv)
        End If

        If lstDisciplinas.Any Then
            query += String.Format(" AND ({0} Is Not NUll AND {0} IN ({1}))", ProfessorSumario.Fk_DisciplinaColumn.QualifiedName, lstDisciplinas.ToCsv)
        End If


        Dim sumarios As DataTable = Q(BdItem.ENSINOBASICO, query, Parameter(Of Date)("dataInicio", dataInicio), {Parameter(Of Date)("dataTermo", dataTermo)})

        Dim faltas As DataTable = PresencasProfessor.PresencaService.ListarFaltasParaMonitorizacaoSumarios(dataInicio, dataTermo, AppItem.ENSINOBASICO, 0)

        'Foreach Turma in Horario
        '  Se o professor tiver aula em q turma,     
        '      Admitimos q num mesmo dia,nao pode dar 2 aulas 'Bookings' da mesma disciplina na mesma turma
        '      Verificamos o horario da dita turma nesse bloco de tempo em q é dada que disciplina e por q professor.
        '      Se o proprio estiver escalado, entao sucesso
        '      Se estiver outro, insucesso.
        '      Se houver falta associada é insucesso

        Dim dictDisciplinas As Dictionary(Of Integer, DALENSINOBASICO.Disciplina) = UtilService.HashDisciplinas(horarios.Distinct(DALIDENT.Horario.Columns.Fk_Disciplina))
        Dim dictTurmas As Dictionary(Of Integer, DALENSINOBASICO.Turma) = UtilService.HashTurma(horarios.Distinct(DALIDENT.Horario.Columns.Fk_Turma))
        Dim dictNomeAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dictTurmas.Select(Function(x) x.Value.Fk_Ano))
        Dim dictEscolas As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(dictTurmas.Select(Function(x) x.Value.Fk_Escola))


        ' Classes that belong to another school year are dropped even though their timetable falls
        ' inside the month.
        Dim lstTurmasIgnorar As List(Of Integer) = dictTurmas.Values.Where(Function(t) t.AnoLectivo <> anoLetivo).Select(Function(t) t.Pk_Turma).ToList

        For Each r As DataRow In horarios.Rows


            Dim dia As DateTime = r.Try(Of DateTime)(DALIDENT.Horario.Columns.Dia, New DateTime(1900, 1, 1))
            Dim horaInicio As String = r.Try(DALIDENT.Horario.Columns.HoraInicio)
            Dim horaTermo As String = r.Try(DALIDENT.Horario.Columns.HoraTermo)
            Dim turmaId As Integer = r.Try(DALIDENT.Horario.Columns.Fk_Turma, 0)
            Dim disciplinaId As Integer = r.Try(DALIDENT.Horario.Columns.Fk_Disciplina, 0)
            Dim grupoOpcao As Integer = r.Try(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim professorId As Integer = r.Try(DALIDENT.Horario.Columns.Fk_Professor, 0)
            Dim turno As Integer = r.Try(DALIDENT.Horario.Columns.NumeroTurno, 0)
            Dim tipoDisciplina As Integer = r.Try(DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0)
            Dim app As Integer = r.Try(DALIDENT.Horario.Columns.AplicacaoOrigem, 0)

            If app = 8 Then : Continue For : End If

            If lstTurmasIgnorar.Contains(turmaId) Then
                Continue For
            End If

            If (professorId < 0) Then
                Continue For
            End If
            Dim termo As DateTime = dia.AddTime(horaTermo)
            ' Termo is the last day at midnight, so the bound is stretched to 23:59 to keep
            ' lessons that end during that last day.
            If Not termo.IsBetween(dataInicio, New Date(dataTermo.Year, dataTermo.Month, dataTermo.Day, 23, 59, 0)) Then
                Continue For
            End If

            Dim temProfessor As Boolean = False

            Dim estadoFalta As String = ""
            ' A recorded absence for this exact slot, including the professor, marks the day "F"
            ' but keeps the real start and end times, so the absent lesson still counts in the
            ' class hour total.
            Dim linhas As DataRow() = faltas.Select(String.Join(" AND ", {
                                                                        "Dia = '" + dia.ToSqlDate + "'",
                                                                        "HoraInicio = '" + horaInicio + "'",
                                                                        "HoraTermo = '" + horaTermo + "'",
                                                                        "TurmaId = " & turmaId,
                                                                        "DisciplinaId = " & disciplinaId,
                                                                        "GrupoOpcaoId = " & grupoOpcao,
                                                                        "ProfessorId = " & professorId,
                                                                        "Turno = " & turno,
                                                                        "TipoDisciplinaId = " & tipoDisciplina
                                                                        }))
            If linhas.Length > 0 Then
                estadoFalta = "F"
                temProfessor = True
            End If

            If Not temProfessor Then

                ' The summary lookup leaves ProfessorId out, because the left join on
                ' ProfessorPresenteSumario yields one row per professor marked present, with 0
                ' when nobody is.
                Dim linhas_ As DataRow() = sumarios.Select(String.Join(" AND ", {
                                                                        "Dia = '" + dia.ToSqlDate + "'",
                                                                        "HoraInicio = '" + horaInicio + "'",
                                                                        "HoraTermo = '" + horaTermo + "'",
                                                                        "TurmaId = " & turmaId,
                                                                        "DisciplinaId = " & disciplinaId,
                                                                        "GrupoOpcaoId = " & grupoOpcao,
                                                                        "Turno = " & turno,
                                                                        "TipoDisciplinaId = " & tipoDisciplina
                                                                        }))
                ' With no summary for the slot the day is "F" and the times become 00:00, so the
                ' lesson adds zero minutes to the class total.
                If linhas_.Length = 0 Then
                    estadoFalta = "F"
                    temProfessor = True
                    horaInicio = "00:00"
                    horaTermo = "00:00"
                End If

                If Not temProfessor Then
                    ' A summary exists but this professor is not among those marked present, which
                    ' is treated like a missing summary: "F" and zero minutes.
                    Dim comProfessor As Boolean = Array.Exists(linhas_, Function(x) CInt(x.Item("ProfessorId")) = professorId)
                    If Not comProfessor Then
                        estadoFalta = "F"
                        temProfessor = True
                        horaInicio = "00:00"
                        horaTermo = "00:00"
                    End If
                End If
            End If

            ' "P" is written only when there is no recorded absence and a summary for the slot
            ' lists this professor as present.
            If Not temProfessor Then : estadoFalta = "P" : End If

            Dim turma As DALENSINOBASICO.Turma = dictTurmas(turmaId)
            Dim anoEscolar As DALIDENT.NomeAnoEscolar = dictNomeAno(turma.Fk_Ano)

            ' Rows are grouped by the displayed name (year designation plus class designation),
            ' not by class id, so two classes with the same text share one line.
            Dim designacaoTurma As String = anoEscolar.Designacao + turma.Designacao

            ' Times are anchored to the same fixed date so that only the difference counts; a
            ' 00:00 to 00:00 pair adds 0 minutes.
            Dim inicio As DateTime = New DateTime(1900, 1, 1).Date.AddTime(horaInicio)
            Dim termo_ As DateTime = New DateTime(1900, 1, 1).Date.AddTime(horaTermo)
            Dim tupla As Tuple(Of DateTime, DateTime) = Tuple.Create(inicio, termo_)

            If Not dictHorasLinhas.ContainsKey(designacaoTurma) Then
                dictHorasLinhas(designacaoTurma) = {tupla}.ToList
            Else
                dictHorasLinhas(designacaoTurma).Add(tupla)
            End If


            Dim dadoTurma As New Relatorios.Alunos.EB216.Formula.DadosTurma
            dadoTurma.Turma = designacaoTurma
            ' There is one DadosTurma per class name and one cell per day of the month, so when a
            ' class has two lessons on the same day, the row processed last decides that day's
            ' mark.
            If Not dictDadosTurma.ContainsKey(designacaoTurma) Then
                dictDadosTurma(designacaoTurma) = dadoTurma
            Else
                dadoTurma = dictDadosTurma(designacaoTurma)
            End If
            Select Case dia.Day
                Case 1
                    dadoTurma.Dia1 = estadoFalta
                Case 2
                    dadoTurma.Dia2 = estadoFalta
                Case 3
                    dadoTurma.Dia3 = estadoFalta
                Case 4
                    dadoTurma.Dia4 = estadoFalta
                Case 5
                    dadoTurma.Dia5 = estadoFalta
                Case 6
                    dadoTurma.Dia6 = estadoFalta
                Case 7
                    dadoTurma.Dia7 = estadoFalta
                Case 8
                    dadoTurma.Dia8 = estadoFalta
                Case 9
                    dadoTurma.Dia9 = estadoFalta
                Case 10
                    dadoTurma.Dia10 = estadoFalta
                Case 11
                    dadoTurma.Dia11 = estadoFalta
                Case 12
                    dadoTurma.Dia12 = estadoFalta
                Case 13
                    dadoTurma.Dia13 = estadoFalta
                Case 14
                    dadoTurma.Dia14 = estadoFalta
                Case 15
                    dadoTurma.Dia15 = estadoFalta
                Case 16
                    dadoTurma.Dia16 = estadoFalta
                Case 17
                    dadoTurma.Dia17 = estadoFalta
                Case 18
                    dadoTurma.Dia18 = estadoFalta
                Case 19
                    dadoTurma.Dia19 = estadoFalta
                Case 20
                    dadoTurma.Dia20 = estadoFalta
                Case 21
                    dadoTurma.Dia21 = estadoFalta
                Case 22
                    dadoTurma.Dia22 = estadoFalta
                Case 23
                    dadoTurma.Dia23 = estadoFalta
                Case 24
                    dadoTurma.Dia24 = estadoFalta
                Case 25
                    dadoTurma.Dia25 = estadoFalta
                Case 26
                    dadoTurma.Dia26 = estadoFalta
                Case 27
                    dadoTurma.Dia27 = estadoFalta
                Case 28
                    dadoTurma.Dia28 = estadoFalta
                Case 29
                    dadoTurma.Dia29 = estadoFalta
                Case 30
                    dadoTurma.Dia30 = estadoFalta
                Case 31
                    dadoTurma.Dia31 = estadoFalta
            End Select
        Next


        For Each kvp As KeyValuePair(Of String, Relatorios.Alunos.EB216.Formula.DadosTurma) In dictDadosTurma
            Dim total As String = GetTotalHorasLinha(dictHorasLinhas(kvp.Key))
            kvp.Value.TotalHoras = total
            lista.Add(kvp.Value)
        Next

        Return lista.OrderBy(Function(x) x.Turma).ToList
    End Function

    Private Function GetHorario(idProfessor As Integer, idDisc As Integer, dataInicio As Date, dataTermo As Date) As Tuple(Of List(Of Relatorios.Alunos.SubEB216_Horario.DadosHorario), List(Of String))
        Dim res As New List(Of Relatorios.Alunos.SubEB216_Horario.DadosHorario)
        Dim linhasAulasConjuntas As New List(Of String)
        Dim resTuple As Tuple(Of List(Of Relatorios.Alunos.SubEB216_Horario.DadosHorario), List(Of String)) = Tuple.Create(res, linhasAulasConjuntas)
        Dim util As New GLOBAL_.UtilService

        Dim tabela As DataTable = Q(BdItem.IDENT, DALIDENT.DB.Select(DALIDENT.Horario.Columns.Dia,
                        DALIDENT.Horario.Columns.HoraInicio,
                        DALIDENT.Horario.Columns.HoraTermo,
                        DALIDENT.Horario.Columns.Fk_Turma) _
            .From(DALIDENT.Horario.Schema) _
            .BuildSqlStatement() + _
                " WHERE " + util.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva + ", 0) = 0" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.GrupoApoio + ", '') = ''" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_Turma + ", 0) > 0" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.AplicacaoOrigem + ", 0) = @app" + _
                " AND " + DALIDENT.Horario.Columns.Fk_Professor + " = @idProfessor" + _
                " AND ISNULL(" + DALIDENT.Horario.Columns.Fk_Disciplina + ", 0) = @idDisc",
                Parameter(Of Date)("dataInicio", dataInicio), {Parameter(Of Date)("dataTermo", dataTermo), Parameter(Of Integer)("app", AppItem.ENSINOBASICO), Parameter(Of Integer)("idProfessor", idProfessor), Parameter(Of Integer)("idDisc", idDisc)})


        Dim lstHorario As New List(Of Horario)

        Dim dictTurmas As Dictionary(Of Integer, DALENSINOBASICO.Turma) = UtilService.HashTurma(tabela.Distinct(DALIDENT.Horario.Columns.Fk_Turma))

        Dim dictNomeAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dictTurmas.Select(Function(x) x.Value.Fk_Ano))
        For Each r As DataRow In tabela.Rows

            Dim dia As DateTime = r.Try(Of DateTime)(DALIDENT.Horario.Columns.Dia)

            Dim hora As String = String.Concat(r.Try(DALIDENT.Horario.Columns.HoraInicio), "-", r.Try(DALIDENT.Horario.Columns.HoraTermo))
            Dim designacaoTurma As String = ""
            Dim turmaId As String = r.Try(DALIDENT.Horario.Columns.Fk_Turma)
            Dim turma As DALENSINOBASICO.Turma = dictTurmas(CInt(turmaId))
            Dim anoEscolar As DALIDENT.NomeAnoEscolar = dictNomeAno(turma.Fk_Ano)

            designacaoTurma = anoEscolar.Designacao + turma.Designacao

            If IsNothing(dia) Then
                Continue For
            End If

            Dim semana As Integer = DaSemanaDoAno(dia)

            lstHorario.Add(New Horario(dia, hora, designacaoTurma, semana))

        Next

        ' Weeks come from the culture's week-of-year rule. Because the range lies inside one
        ' calendar year, the numbers rise through the month and are renumbered 1, 2, 3... as
        ' semanaIndice.
        Dim lstSemanas = lstHorario.OrderBy(Function(x) x.Semana).GroupBy(Function(x) x.Semana).ToList
        Dim semanaIndice As Integer = 1
        For Each semana In lstSemanas
            Dim listaHorario As New List(Of Relatorios.Alunos.SubEB216_Horario.DadosHorario)
            ' Slots are sorted as "inicio-termo" text, which gives time order only while the hours
            ' are zero-padded.
            For Each h In semana.OrderBy(Function(x) x.Hora)
                Dim designacao As String = h.Designacao

                Dim dd As New Relatorios.Alunos.SubEB216_Horario.DadosHorario
                dd.TurnoDescricao = String.Format("Turno ({0}.ª S)", semanaIndice)
                dd.Turno = h.Hora

                ' Each grid row is one week and one time slot. When the same slot appears again in
                ' that week, the existing row object is changed in place. If that weekday cell is
                ' already filled, the class name is added on a new line (joint lessons).
                Dim jaExiste As Boolean = res.Any(Function(x) x.TurnoDescricao = dd.TurnoDescricao AndAlso x.Turno = dd.Turno)
                If jaExiste Then
                    Dim d As Relatorios.Alunos.SubEB216_Horario.DadosHorario = res.Where(Function(x) x.TurnoDescricao = dd.TurnoDescricao AndAlso x.Turno = dd.Turno).FirstOrDefault
                    dd = SetDesignacaoDiaSemana(h.Dia, d, designacao, True)
                Else
                    dd = SetDesignacaoDiaSemana(h.Dia, dd, designacao, False)
                    res.Add(dd)
                End If
            Next
            semanaIndice += 1
        Next

        ' With no timetable entries, both lists come back empty.
        If Not res.Any Then
            Return resTuple
        End If

        ' Tabelas gets one empty entry per week plus one per grid row. For example, weeks with 3
        ' and 4 slots give 2 + 7 = 9 entries.
        res.GroupBy(Function(x) x.TurnoDescricao).ToList.ForEach(Sub(y)
                                                                     linhasAulasConjuntas.Add("")
                                                                     y.ToList.ForEach(Sub(z) linhasAulasConjuntas.Add(""))
                                                                 End Sub)

        ' The labels sort correctly as text because a month spans at most six weeks, so the index
        ' stays a single digit. OrderBy is stable, so the slot order within each week is kept.
        Return Tuple.Create((From z In res Order By z.TurnoDescricao).ToList, linhasAulasConjuntas)
    End Function

    Private Function SetDesignacaoDiaSemana(dia As Date, horario As Relatorios.Alunos.SubEB216_Horario.DadosHorario, designacao As String, comAulaConjuntas As Boolean) As Relatorios.Alunos.SubEB216_Horario.DadosHorario

        ' Lessons on Saturday or Sunday fill no column, but their week and slot row is still
        ' created.
        Select Case dia.DayOfWeek
            Case DayOfWeek.Monday
                horario.Segunda = GetDesignacaoDiaSemana(horario.Segunda, designacao, comAulaConjuntas)
            Case DayOfWeek.Tuesday
                horario.Terca = GetDesignacaoDiaSemana(horario.Terca, designacao, comAulaConjuntas)
            Case DayOfWeek.Wednesday
                horario.Quarta = GetDesignacaoDiaSemana(horario.Quarta, designacao, comAulaConjuntas)
            Case DayOfWeek.Thursday
                horario.Quinta = GetDesignacaoDiaSemana(horario.Quinta, designacao, comAulaConjuntas)
            Case DayOfWeek.Friday
                horario.Sexta = GetDesignacaoDiaSemana(horario.Sexta, designacao, comAulaConjuntas)
        End Select

        Return horario
    End Function

    ''' <summary>
    ''' A joint lesson is appended only when the cell already has text. Otherwise the new name
    ''' replaces the cell.
    ''' </summary>
    Private Function GetDesignacaoDiaSemana(designacaoAnterior As String, designacao As String, comAulaConjuntas As Boolean) As String
        If Not String.IsNullOrEmpty(designacaoAnterior) AndAlso comAulaConjuntas Then
            Return String.Format("{0}{1}{2}", designacaoAnterior, Environment.NewLine, designacao)
        End If
        Return designacao
    End Function

    ''' <summary>
    ''' The week rule and the first day of the week come from the culture named by Culture.GetName,
    ''' so a different culture can move the week boundaries.
    ''' </summary>
    Private Function DaSemanaDoAno(dia As DateTime) As Integer
        Dim cultureInfo As New Globalization.CultureInfo(Culture.GetName)
        Dim dtfi As Globalization.DateTimeFormatInfo = cultureInfo.DateTimeFormat
        Return cultureInfo.Calendar.GetWeekOfYear(dia, dtfi.CalendarWeekRule, dtfi.FirstDayOfWeek)
    End Function

    ''' <summary>
    ''' Turns the "XhMM" format back into "X:MM" for AddTime. For example, "2h05" splits into "2"
    ''' and "05", giving 02:05. Empty or blank input counts as 00:00.
    ''' </summary>
    Private Function ConvertToValidTime(time As String) As DateTime
        Dim d As DateTime = New DateTime(1900, 1, 1).Date
        If String.IsNullOrWhiteSpace(time) Then
            Return d.AddTime("00:00")
        End If
        Dim parts As String() = time.Split("h"c)
        If Not parts.Any Then
            Return d.AddTime("00:00")
        End If

        Dim novaHora As String = String.Format("{0}:{1}", parts.First, parts.Last)
        Return d.AddTime(novaHora)
    End Function

    ''' <summary>
    ''' Parses each "XhMM" total back into hours and minutes and adds them together. A TimeSpan
    ''' holds whole days apart, so the days are turned back into hours: "20h30" plus "5h45" gives 1
    ''' day, 2 hours and 15 minutes, which becomes "26h15".
    ''' </summary>
    Private Function GetTotalHoras(horasLinhas As List(Of String)) As String
        ' An empty list gives an empty string, not "0h00".
        If Not horasLinhas.Any Then
            Return ""
        End If
        Dim total As New TimeSpan

        For Each item As String In horasLinhas
            Dim parts As String() = item.Split("h"c)
            If parts.Length = 2 Then
                total = total.Add(New TimeSpan(CInt(parts.First), CInt(parts.Last), 0))
            End If
        Next

        Dim h As Integer = total.Hours
        Dim m As Integer = total.Minutes

        If total.Days > 0 Then
            h = CInt(h + TimeSpan.FromDays(total.Days).TotalHours)
        End If

        Return String.Format("{0}h{1}", h, GetFormattedMinute(m))
    End Function

    Private Function GetTotalHorasLinha(datas As List(Of Tuple(Of DateTime, DateTime))) As String
        If Not datas.Any Then
            Return ""
        End If

        ' Sums lesson lengths in minutes. For example, three 50-minute lessons give 150 minutes,
        ' so the result is "2h30".
        Dim total As Double = datas.Select(Function(x) (x.Item2.Subtract(x.Item1).TotalMinutes)).Sum
        Dim horas As Integer = CInt(Fix(TimeSpan.FromMinutes(total).TotalHours))
        Dim min As Integer = TimeSpan.FromMinutes(total).Minutes
        Return String.Format("{0}h{1}", horas, GetFormattedMinute(min))
    End Function

    ''' <summary>
    ''' Pads minutes to two digits, so 5 becomes "05" and 45 stays "45".
    ''' </summary>
    Private Function GetFormattedMinute(val As Integer) As String
        Dim s As String = val.ToString
        If val < 10 Then : s = "0" + s : End If
        Return s
    End Function

    Public Function GetDisciplinasDoProfessorAEC(idProfessor As Integer, anoLetivo As Integer) As List(Of Disciplinas)
        Return _GetDisciplinasDoProfessorAEC(idProfessor, anoLetivo)
    End Function

    ''' <summary>
    ''' AEC disciplines are those whose curriculum row has DisciplinaAEC = 1, are assigned to this
    ''' professor through OfertaProfessor, and belong to a class of the given school year. The joins
    ''' are not deduplicated, so a discipline can appear once per matching class or shift.
    ''' </summary>
    Private Shared Function _GetDisciplinasDoProfessorAEC(idProfessor As Integer, anoLetivo As Integer) As List(Of Disciplinas)
        Dim util As New GLOBAL_.UtilService
        Dim query As String = DALENSINOBASICO.DB.Select(Disciplina.Columns.NomeExtenso,
                                        Disciplina.Columns.Pk_Disciplina) _
                                .From(MatrizCurricular.Schema) _
                                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                .BuildSqlStatement() + _
                                " WHERE ISNULL(" + MatrizCurricular.DisciplinaAECColumn.QualifiedName + ", 0) = 1" + _
                                    " AND ISNULL(" + OfertaProfessor.Fk_ProfessorColumn.QualifiedName + ", 0) = @idProfessor" + _
                                    " AND " + Turma.AnoLectivoColumn.QualifiedName + " = @anoLetivo"


        Return Q(BdItem.ENSINOBASICO, query, Parameter(Of Integer)("idProfessor", idProfessor), {Parameter(Of Integer)("anoLetivo", anoLetivo)}).ToTypedList(Of Disciplinas)
    End Function

    ''' <summary>
    ''' The municipal service is built for the calendar year and date range, and its teachers are
    ''' returned ordered by name.
    ''' </summary>
    Public Function GetProfessoresAEC(dataInicio As Date, dataTermo As Date, anoCivilDoMes As Integer) As List(Of MunicipioAECService.Professor)
        Dim servico = New MunicipioAECService(anoCivilDoMes, dataInicio, dataTermo)
        Dim lista As List(Of MunicipioAECService.Professor) = servico. _
                                                              GetListaProfessores()

        Return lista.OrderBy(Function(x) x.Nome).ToList
    End Function

    ''' <summary>
    ''' One timetable entry for the grid. Hora holds "inicio-termo" and Semana holds the
    ''' week-of-year number used for grouping.
    ''' </summary>
    Public Class Horario
        Public Sub New()

        End Sub
        Public Sub New(dia As DateTime, hora As String, designacao As String, semana As Integer)
            Me.Dia = dia
            Me.Hora = hora
            Me.Designacao = designacao
            Me.Semana = semana
        End Sub
        Property Dia As DateTime
        Property Hora As String
        Property Designacao As String
        Property Semana As Integer
    End Class


    ''' <summary>
    ''' Target of ToTypedList, and its property names match the columns selected in the AEC query.
    ''' </summary>
    Public Class Disciplinas
        Public Sub New()

        End Sub
        Public Sub New(pk_Disciplina As Integer, nomeExtenso As String)

            Me.Pk_Disciplina = pk_Disciplina

            Me.NomeExtenso = nomeExtenso

        End Sub

        Public Property Pk_Disciplina As Integer


        Public Property NomeExtenso As String

    End Class

    ''' <summary>
    ''' True as soon as the professor has at least one AEC discipline in that school year.
    ''' </summary>
    Public Shared Function TemAEC(idProfessor As Integer, anoLetivo As Integer) As Boolean
        Return _GetDisciplinasDoProfessorAEC(idProfessor, anoLetivo).Any()
    End Function

End Class
End Namespace
