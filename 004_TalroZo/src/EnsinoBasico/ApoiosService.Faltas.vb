Imports System.Text
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class ApoiosService

        ''' <summary>
        ''' Deletes the support absences of these support plans' students whose summary, held by the plan's teacher in
        ''' its subject and group, falls between dataInicio and dataTermo, and logs them in one entry, as the vocational
        ''' support service does. Does nothing for no plans, year 0, a date at Date.MinValue or Date.MaxValue (unset
        ''' limits) or an end before the start.
        ''' </summary>
        Public Sub ApagaFaltasEntreDatas(pksFichas As IEnumerable(Of Integer), anoLectivo As Integer, dataInicio As Date, dataTermo As Date, user As String, ip As String)
            ' Start and end are compared by day only, so a start of 10:00 and an end of 08:00 on
            ' the same day still pass this check.
            If pksFichas Is Nothing OrElse Not pksFichas.Any() OrElse anoLectivo = 0 OrElse {dataInicio, dataTermo}.Contains(Date.MinValue) OrElse {dataInicio, dataTermo}.Contains(Date.MaxValue) OrElse dataTermo.Date < dataInicio.Date Then
                Return
            End If
            ' Passed to SetLog as the log entry's object type.
            Dim idTipoObjetoLogApagarFaltas As String = "B3AE00F1-80DB-424B-9161-9E926BABD6A6"
            ' Filled once per absence row, in the order of the SELECT list below; a null value in
            ' any of these columns is written as 0.
            Dim logModelApagarFalta As String = "PK_SumarioFaltaApoioIndividual:{0},PK_FichaApoio:{1},PK_SumarioApoio:{2},FK_TipoFalta:{3},FK_MotivoJustificacaoFalta:{4}"
            ' Summaries are matched to a plan by teacher, subject and group rather than by plan
            ' key, and absences by summary and student. The text stops after the WHERE clause so
            ' that each chunk can append its own IN condition.
            Dim sqlFaltas As String = "SELECT " & String.Join(",", {SumarioFaltaApoioIndividual.Pk_SumarioFaltaApoioIndividualColumn.QualifiedName, FichaApoio.Pk_FichaApoioColumn.QualifiedName, SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn.QualifiedName, SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName, SumarioFaltaApoioIndividual.Fk_MotivoJustificacaoFaltaColumn.QualifiedName}) &
                " FROM " & Tables.FichaApoio &
                " INNER JOIN " & Tables.SumarioApoioIndividual & " ON " & String.Join(" AND ", {SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " = " & FichaApoio.Fk_ProfessorApoioColumn.QualifiedName, SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " = " & FichaApoio.Fk_DisciplinaColumn.QualifiedName, SumarioApoioIndividual.GrupoColumn.QualifiedName & " = " & FichaApoio.GrupoColumn.QualifiedName}) &
                " INNER JOIN " & Tables.SumarioFaltaApoioIndividual & " ON " & String.Join(" AND ", {SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn.QualifiedName & " = " & SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn.QualifiedName, SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " = " & FichaApoio.Fk_AlunoColumn.QualifiedName}) &
                " WHERE " & FichaApoio.AnoLectivoColumn.QualifiedName & " = @anoLectivo AND " & UtilService.SQLIsBetweenParam(SumarioApoioIndividual.DataSumarioColumn.QualifiedName, "dataInicio", "dataTermo")

            Dim logBuilder As New StringBuilder
            ' The header is written first; the whole log is saved only if at least one absence is
            ' deleted.
            logBuilder.AppendLine("Apagou faltas de apoios entre " & dataInicio.To_ddmmyyyy_ZeroPadded & " e " & dataTermo.To_ddmmyyyy_ZeroPadded)
            Dim pksFaltasApagar As New List(Of Integer)
            ' Each chunk of up to 2000 distinct plan keys runs one query, so 4500 keys give three
            ' queries of 2000, 2000 and 500.
            For Each listaPksFichas As List(Of Integer) In UtilService.GetSplittedList(pksFichas.Distinct, 2000)
                ' The dates are passed truncated to the day, the same way the guard compared them.
                Dim dtFaltas As DataTable = MilaLia.Core.SQL.Q(DB_NAME, sqlFaltas & " AND " & FichaApoio.Pk_FichaApoioColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(listaPksFichas, ""),
                                                               MilaLia.Core.SQL.Parameter(Of Integer)("anoLectivo", anoLectivo), MilaLia.Core.SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter(Of Date)("dataTermo", dataTermo.Date))
                For Each r As DataRow In dtFaltas.Rows
                    ' A null key reads as 0 and is still added to the delete list.
                    Dim pkFalta As Integer = r.Try(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0)
                    pksFaltasApagar.Add(pkFalta)
                    ' Log lines are added before duplicates are removed, so an absence reached
                    ' through two plans is logged twice but deleted once.
                    logBuilder.AppendLine(String.Format(logModelApagarFalta, pkFalta, r.Try(FichaApoio.Columns.Pk_FichaApoio, 0), r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0), r.Try(SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, 0), r.Try(SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta, 0)))
                Next
            Next
            ' Nothing matched, so nothing is deleted and no log entry is written.
            If Not pksFaltasApagar.Any() Then Return

            ' One absence can come back through several plans (same student, teacher, subject and group).
            For Each sublista As List(Of Integer) In UtilService.GetSplittedList(pksFaltasApagar.Distinct, 2000)
                ' Deletes run in chunks of 2000 keys as well.
                DALENSINOBASICO.DB.Delete.From(SumarioFaltaApoioIndividual.Schema).Where(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual).In(sublista).Execute()
            Next
            ' This runs only after every delete chunk has finished; if a delete throws, no log
            ' entry is written.
            Call New LogService(user, ip).SetLog(idTipoObjetoLogApagarFaltas, logBuilder.ToString())
        End Sub

    End Class

End Namespace
