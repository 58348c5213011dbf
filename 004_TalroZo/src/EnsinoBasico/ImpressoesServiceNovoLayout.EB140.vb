Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    Partial Public Class ImpressoesServiceNovoLayout

        ''' <summary>
        ''' EB140: the lessons a teacher summarised in a class between the first term's start and the
        ''' third term's end, one row per summary in date and time order.
        ''' </summary>
        Public Function ImprimeEB140(idProfessor As Integer, idTurma As Integer, inicio As Date, fim As Date, anoLectivo As Integer, app As AppItem, anoCurricular123 As Boolean) As DataTable
            ' Rests on EB140's inputs (teacher, class, the year's dates) and the ProfessorSumario columns; the class name follows anoCurricular123 as HashNomesTurmasProfissional does.
            Dim sqlSumarios As String = "SELECT " & ProfessorSumario.Columns.DataSumario & " AS Data, " & ProfessorSumario.Columns.HoraInicio & " AS HoraInicio, " &
                ProfessorSumario.Columns.HoraTermo & " AS HoraTermo, " & ProfessorSumario.Columns.Fk_Disciplina & " AS IDDisciplina, " &
                ProfessorSumario.Columns.NumeroSumario & " AS NumSumario, " & ProfessorSumario.Columns.DescricaoSumario & " AS Sumario FROM " & Tables.ProfessorSumario &
                " WHERE " & ProfessorSumario.Columns.Fk_Professor & " = @idProfessor AND " & ProfessorSumario.Columns.Fk_Turma & " = @idTurma AND " &
                ProfessorSumario.Columns.DataSumario & " BETWEEN @inicio AND @fim ORDER BY " & ProfessorSumario.Columns.DataSumario & ", " & ProfessorSumario.Columns.HoraInicio
            ' Both bounds are cut to their date and BETWEEN includes both ends, so a summary dated
            ' exactly on fim is returned.
            Dim dt As DataTable = SQL.Q(DB_NAME, sqlSumarios, SQL.Parameter("idProfessor", idProfessor), SQL.Parameter("idTurma", idTurma),
                                        SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date))

            ' The four display columns are added before the empty check, so even an empty result
            ' carries every column.
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Professor", GetType(String))
            dt.Columns.Add("AnoLectivo", GetType(Integer))
            ' With no rows, the lookups below are skipped.
            If dt.Rows.Count = 0 Then Return dt

            ' Subject names are looked up once, for the distinct subject ids in the result, rather
            ' than once per row.
            Dim disciplinas = UtilService.HashDisciplinas(dt.Distinct(Of Integer)("IDDisciplina"))
            Dim professores = UtilService.DaIdentProfs({idProfessor})
            ' Every row has the same class, so its name is resolved once. The vocational app takes
            ' the first name HashNomesTurmasProfissional returns, which is Nothing when there is
            ' none. Other apps use TurmaService.
            Dim turma As String = If(app = AppItem.PROFISSIONAL,
                                     UtilService.HashNomesTurmasProfissional({idTurma}, True, anoCurricular123).Values.FirstOrDefault,
                                     (New TurmaService).DaNomeTurmaComAno(idTurma, True))
            For Each r As DataRow In dt.Rows
                Dim idDisciplina = r.Try("IDDisciplina", 0)
                ' A subject id missing from the lookup leaves the name empty instead of throwing.
                ' The teacher name below follows the same rule.
                r("Disciplina") = If(disciplinas.ContainsKey(idDisciplina), disciplinas(idDisciplina).NomeExtenso, "")
                r("Turma") = turma
                r("Professor") = If(professores.ContainsKey(idProfessor), professores(idProfessor).Nome, "")
                ' The school year comes from the parameter, not from the summary rows.
                r("AnoLectivo") = anoLectivo
            Next
            Return dt
        End Function

    End Class
End Namespace
