Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' The class figures that the enrolment processing reads (the excellence data of a class's students).
    ''' </summary>
    Public Class EstatisticaService

        ''' <summary>
        ''' One row per student of the class (IDAluno) with the average of their numeric 3rd-term marks (Media3),
        ''' the marks the excellence board ranks by (0 when the student has none). The course, school, year and
        ''' school year narrow the class's enrolments to those of that year (0: any).
        ''' </summary>
        Public Function DaListaDeDadosExcelencia(pkCurso As Integer, fkEscola As Integer, anoLectivo As Integer, idTurma As Integer, fkAno As Integer) As DataTable
            Dim q = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " IDAluno",
                                              DALENSINOBASICO.LinhaMatriculaNota.Nota3PColumn.QualifiedName & " Nota3P") _
                    .From(DALENSINOBASICO.Matricula.Schema) _
                    .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                    .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                    .LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                    .Where(DALENSINOBASICO.Turma.Pk_TurmaColumn).IsEqualTo(idTurma)
            If anoLectivo > 0 Then q = q.And(DALENSINOBASICO.Turma.AnoLectivoColumn).IsEqualTo(anoLectivo)
            If fkAno > 0 Then q = q.And(DALENSINOBASICO.Turma.Fk_AnoColumn).IsEqualTo(fkAno)
            Dim dados = q.ExecuteDataSet().Tables(0)

            Dim res As New DataTable()
            res.Columns.Add("IDAluno", GetType(Integer))
            res.Columns.Add("Media3", GetType(Double))
            For Each g In dados.Rows.Cast(Of DataRow)().GroupBy(Function(r) r.Try("IDAluno", 0))
                res.Rows.Add(g.Key, MediaNumerica(g.Select(Function(r) r.Try("Nota3P", ""))))
            Next
            Return res
        End Function

        ''' <summary>The average of the marks that are numbers, rounded to two places (0 when none is).</summary>
        Public Shared Function MediaNumerica(notas As IEnumerable(Of String)) As Double
            Dim valores As New List(Of Double)
            For Each n In notas
                Dim v As Double
                If Double.TryParse(If(n, "").Trim().Replace(",", "."), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, v) Then valores.Add(v)
            Next
            If valores.Count = 0 Then Return 0
            Return Math.Round(valores.Average(), 2)
        End Function

    End Class
End Namespace
