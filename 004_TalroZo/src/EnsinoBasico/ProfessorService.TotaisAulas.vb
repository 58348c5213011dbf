Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class ProfessorService

    ''' <summary>
    ''' The lessons given (numbered summaries) of each subject of the classes between two dates, whatever their
    ''' shift: one total per class and subject, none for a subject without summaries.
    ''' </summary>
    Public Function DaTotalAulasDadasTurmasSemTurno(pksTurma As List(Of Integer), dataInicio As DateTime, dataFim As DateTime) As List(Of TotalAulasDadasTurmaDisciplina)
        Dim res As New List(Of TotalAulasDadasTurmaDisciplina)
        ' The early return also keeps the query from being built with an empty IN list, which
        ' would not be valid SQL.
        If pksTurma Is Nothing OrElse pksTurma.Count = 0 Then Return res

        ' Both dates are cut to their day, and BETWEEN includes both ends.
        Dim parametros As New List(Of SqlClient.SqlParameter) From {
            MilaLia.Core.SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter(Of Date)("dataFim", dataFim.Date)}
        Dim nomes As New List(Of String)
        ' Each class id gets its own parameter, so ids {12, 40} produce "@turma0, @turma1" bound
        ' to 12 and 40.
        For i As Integer = 0 To pksTurma.Count - 1
            nomes.Add("@turma" & i)
            parametros.Add(MilaLia.Core.SQL.Parameter(Of Integer)("turma" & i, pksTurma(i)))
        Next

        ' A null SemNumeracao counts as numbered. Grouping is by class and subject only, so every
        ' shift offering of a subject adds to one total.
        Dim query As String = "SELECT " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " AS IdTurma, " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " AS IdDisciplina, " &
            "COUNT(" & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS Total FROM " & DALENSINOBASICO.ProfessorSumario.Schema.TableName &
            " WHERE " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " IN (" & String.Join(", ", nomes) & ")" &
            " AND isnull(" & DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao & ",0) = 0 " &
            " AND (" & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataFim) " &
            " GROUP BY " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & ", " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina

        ' Each grouped row becomes one entry, and any null column reads as 0.
        For Each row As DataRow In MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Basico, query, parametros.ToArray()).Rows
            res.Add(New TotalAulasDadasTurmaDisciplina With {.IdTurma = row.Try("IdTurma", 0), .IdDisciplina = row.Try("IdDisciplina", 0), .Total = row.Try("Total", 0)})
        Next
        Return res
    End Function

End Class

''' <summary>
''' The lessons given of one subject of one class (ProfessorService.DaTotalAulasDadasTurmasSemTurno).
''' </summary>
Public Class TotalAulasDadasTurmaDisciplina
    Public Property IdTurma As Integer
    Public Property IdDisciplina As Integer
    ''' <summary>
    ''' Groups exist only where matching summaries exist, so a returned total is always at least 1.
    ''' </summary>
    Public Property Total As Integer
End Class
End Namespace
