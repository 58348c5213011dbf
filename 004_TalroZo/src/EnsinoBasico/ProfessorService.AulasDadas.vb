Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class ProfessorService

    ''' <summary>
    ''' The lessons given (numbered summaries) of the class in the subjects between two dates, per
    ''' subject and shift offer: columns NSumarios, Fk_Disciplina, Fk_OfertaTurno and the offer's
    ''' Fk_GrupoOpcaoDisciplinar (as DaTotalAulasDadasDisciplinasTurmaModulo gives them for modules).
    ''' </summary>
    Public Function DaTotalAulasDadasDisciplinasTurma(pksDisciplina As List(Of Integer), pkTurma As Integer, dataInicio As Date, dataFim As Date) As DataTable
        ' Only the date part of each bound is sent, and BETWEEN includes both ends, so a summary
        ' dated on dataFim itself is counted.
        Dim parametros As New List(Of SqlClient.SqlParameter) From {
            MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
            MilaLia.Core.SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter(Of Date)("dataFim", dataFim.Date)}
        Dim nomes As New List(Of String)
        ' A Nothing list is treated as empty, and Distinct gives each key only one parameter.
        ' Example: {5, 5, 7} becomes @disciplina0 = 5 and @disciplina1 = 7.
        Dim ids = If(pksDisciplina, New List(Of Integer)).Distinct().ToList()
        ' Each key is sent as its own named parameter, so no key value is written into the SQL
        ' text.
        For i As Integer = 0 To ids.Count - 1
            nomes.Add("@disciplina" & i)
            parametros.Add(MilaLia.Core.SQL.Parameter(Of Integer)("disciplina" & i, ids(i)))
        Next
        ' With no keys the filter becomes IN (NULL). A comparison with NULL is never true, so the
        ' query runs and returns an empty table instead of failing on an empty IN ().
        If nomes.Count = 0 Then nomes.Add("NULL")

        Dim ps = DALENSINOBASICO.ProfessorSumario.Schema.TableName
        ' Summaries with SemNumeracao set to a non-zero value are not counted, and a NULL flag
        ' counts as numbered. The left joins keep summaries that have no shift offer, matrix or
        ' option group. For those, the group column is reported as 0.
        Dim query As String = "SELECT COUNT(ps." & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS NSumarios, " &
            "ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " AS Fk_Disciplina, " &
            "ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " AS Fk_OfertaTurno, " &
            "ISNULL(mc." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS Fk_GrupoOpcaoDisciplinar " &
            "FROM " & ps & " ps " &
            "LEFT JOIN " & DALENSINOBASICO.OfertaTurno.Schema.TableName & " ot ON ot." & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " " &
            "LEFT JOIN " & DALENSINOBASICO.OfertaCurricular.Schema.TableName & " oc ON oc." & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = ot." & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " " &
            "LEFT JOIN " & DALENSINOBASICO.MatrizCurricular.Schema.TableName & " mc ON mc." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = oc." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " " &
            "WHERE ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " = @pkTurma" &
            " AND ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " IN (" & String.Join(", ", nomes) & ")" &
            " AND ISNULL(ps." & DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao & ", 0) = 0" &
            " AND ps." & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataFim" &
            " GROUP BY ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & ", ps." & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno &
            ", mc." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar

        ' The query runs on the Basico connection and returns one row per discipline, shift offer
        ' and option group.
        Return MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Basico, query, parametros.ToArray())
    End Function

End Class
End Namespace
