Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Map 084, the attendance of a class's students between two dates: one row per student with the
    ''' lessons summarised for the class in the given subjects (TotalT), the hours the student attended
    ''' (TotalH: lessons less the student's absences, times the class's lesson length) and the days
    ''' attended (TotalD: lesson days on which the student missed fewer lessons than were given).
    ''' </summary>
    Public Function ImprimirMapa084(listaDisciplinas As List(Of DTODisciplina), pkTurma As Integer, dataInicio As Date, dataTermo As Date,
                                    ordemProcesso As Boolean, periodo As Integer, soFIeFJ As Boolean, contaFaltasRecuperacao As Boolean, ordenarAlfa As Boolean) As DataTable
        ' Rests on its callers (the FSE sheets read NProcesso, TotalH and TotalD) and on the summaries and
        ' absences the other maps count: periodo, soFIeFJ and contaFaltasRecuperacao go to DaListaNumeroFaltasPorPeriodo.
        Dim dt As New DataTable
        dt.Columns.Add("NumOrdem", GetType(String))
        dt.Columns.Add("NProcesso", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("TotalT", GetType(Integer))
        dt.Columns.Add("TotalH", GetType(Double))
        dt.Columns.Add("TotalD", GetType(Integer))

        Dim alunos = (New TurmaService).DaListaAlunosTurma(pkTurma)
        Dim pksDisciplinas = listaDisciplinas.Select(Function(d) d.Pk_Disciplina).Distinct.ToList
        If alunos.Count = 0 OrElse pksDisciplinas.Count = 0 Then Return dt

        Dim pksMatriculas = alunos.Select(Function(a) a.FK_Matricula).Distinct.ToList
        Dim minutosTempo As Integer = (New TurmaService).DaMinutosCadaTempoLectivo(pkTurma)

        ' Lessons summarised for the class per day.
        Dim sqlTempos As String = "SELECT CAST(" & ProfessorSumario.Columns.DataSumario & " AS DATE) AS Dia, COUNT(*) AS Tempos FROM " & Tables.ProfessorSumario &
            " WHERE " & ProfessorSumario.Columns.Fk_Turma & " = @pkTurma AND " & ProfessorSumario.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
            " AND " & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo GROUP BY CAST(" & ProfessorSumario.Columns.DataSumario & " AS DATE)"
        Dim dtTempos As DataTable = SQL.Q(DB_NAME, sqlTempos, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))
        Dim temposPorDia As Dictionary(Of Date, Integer) = dtTempos.Rows.Cast(Of DataRow).ToDictionary(Function(r) CDate(r("Dia")), Function(r) CInt(r("Tempos")))
        Dim totalTempos As Integer = temposPorDia.Values.Sum()

        ' The student's absences in those subjects, per enrolment and per day.
        Dim dtFaltas As DataTable = (New FaltasServiceNovoLayout).DaListaNumeroFaltasPorPeriodo(pksMatriculas, dataInicio, dataTermo, pksDisciplinas, periodo, soFIeFJ, contaFaltasRecuperacao)
        Dim sqlDias As String = "SELECT " & LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula, CAST(" & MatriculaFaltum.Columns.DataFalta & " AS DATE) AS Dia, COUNT(*) AS Faltas FROM " & Tables.MatriculaFaltum &
            " INNER JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
            " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") &
            " AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo" &
            If(soFIeFJ, " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4)", "") &
            " GROUP BY " & LinhaMatricula.Columns.Fk_Matricula & ", CAST(" & MatriculaFaltum.Columns.DataFalta & " AS DATE)"
        Dim dtDias As DataTable = SQL.Q(DB_NAME, sqlDias, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))

        For Each aluno In alunos.GroupBy(Function(a) a.FK_Matricula).Select(Function(g) g.First)
            Dim pkMatricula = aluno.FK_Matricula
            Dim faltas As Integer = dtFaltas.Select("Fk_Matricula = " & pkMatricula).Sum(Function(r) CInt(r("Faltas")))
            Dim faltasPorDia = dtDias.Select("Fk_Matricula = " & pkMatricula).ToDictionary(Function(r) CDate(r("Dia")), Function(r) CInt(r("Faltas")))
            Dim dias As Integer = temposPorDia.Where(Function(d) Not faltasPorDia.ContainsKey(d.Key) OrElse faltasPorDia(d.Key) < d.Value).Count
            dt.Rows.Add(If(aluno.NumeroOrdemTurma = 0, "", CStr(aluno.NumeroOrdemTurma)), aluno.NumeroProcesso, aluno.NomeAluno, totalTempos,
                        HorasAssistidas(totalTempos, faltas, minutosTempo), dias)
        Next

        Dim coluna As String = If(ordenarAlfa, "Nome", If(ordemProcesso, "NProcesso", "NumOrdem"))
        dt.DefaultView.Sort = coluna
        Return dt.DefaultView.ToTable()
    End Function

    ''' <summary>
    ''' Hours attended: the lessons given less those missed (never below zero), times the lesson's
    ''' minutes, in hours.
    ''' </summary>
    Public Shared Function HorasAssistidas(tempos As Integer, faltas As Integer, minutosTempo As Integer) As Double
        Return Math.Max(0, tempos - faltas) * minutosTempo / 60.0
    End Function

End Class
End Namespace
