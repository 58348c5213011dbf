Imports MilaLia.Core.Extensions.Data
Imports DAL = InovarDal.DALENSINOBASICO

Namespace EnsinoBasico

    Partial Public Class ProfessorService

        ''' <summary>
        ''' Replaces the absences of one non-teaching activity summary, as GravaSumarioActividadeNaoLectivaPresencas does
        ''' the attendance: the rows of the summary, activity, date and times are removed, then one row is inserted per
        ''' pupil and absence type of dFaltas (pupil key -> absence types). A justification already stored for the same
        ''' pupil and type is kept. origem names the caller in the log.
        ''' </summary>
        Public Sub GravarFaltasSumarioAtividade(dataSumario As Date, horainicio As String, horatermo As String, fkActividadeNaoLectiva As Integer, fkProfessorActividadeNaoLectiva As Integer, pkSumario As Integer, dFaltas As Dictionary(Of Integer, List(Of Integer)), origem As String, user As String, ip As String)
            ' Maps each (pupil, absence type) to the justification reason already stored, so it
            ' can be restored after the rows are replaced.
            Dim justificacoes As New Dictionary(Of Tuple(Of Integer, Integer), Integer)
            ' The read must run before the delete, and it uses the same five filters, so it sees
            ' exactly the rows about to be removed.
            Using dt As DataTable = DAL.DB.Select(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno, DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta, DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta) _
                                         .From(DAL.SumariosActividadesNaoLectivasFalta.Schema) _
                                         .Where(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_SumarioActividadeNaoLectiva).IsEqualTo(pkSumario) _
                                         .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(fkActividadeNaoLectiva) _
                                         .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Data).IsEqualTo(dataSumario.Date) _
                                         .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraInicio).IsEqualTo(horainicio) _
                                         .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraTermo).IsEqualTo(horatermo) _
                                         .ExecuteDataSet().Tables(0)
                For Each row As DataRow In dt.Rows
                    ' Try falls back to 0 for an empty reason, and only positive reasons are kept.
                    ' A row for pupil 12, type 3 with reason 7 stores (12, 3) -> 7. If two rows
                    ' share a key, the later one wins.
                    Dim motivo As Integer = row.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta, 0)
                    If motivo > 0 Then justificacoes(Tuple.Create(row.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno, 0), row.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta, 0))) = motivo
                Next
            End Using

            ' Removes every absence of this summary, activity, date and time window, including
            ' those of pupils absent from dFaltas, so the insert below leaves exactly what dFaltas
            ' lists.
            DAL.DB.Delete().From(DAL.SumariosActividadesNaoLectivasFalta.Schema).Where(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_SumarioActividadeNaoLectiva).IsEqualTo(pkSumario).And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(fkActividadeNaoLectiva).And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Data).IsEqualTo(dataSumario.Date).And(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraInicio).IsEqualTo(horainicio).And(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraTermo).IsEqualTo(horatermo).Execute()

            ' A pupil whose list is empty gets no rows, and an empty dFaltas leaves the summary
            ' with no absences.
            For Each aluno In dFaltas
                For Each tipoFalta In aluno.Value
                    Dim falta As New DAL.SumariosActividadesNaoLectivasFalta
                    falta.Data = dataSumario.Date
                    falta.Fk_ActividadeNaoLectiva = fkActividadeNaoLectiva
                    falta.Fk_Aluno = aluno.Key
                    falta.Fk_SumarioActividadeNaoLectiva = pkSumario
                    falta.HoraInicio = horainicio
                    falta.HoraTermo = horatermo
                    falta.Fk_TipoFalta = tipoFalta
                    Dim motivo As Integer
                    ' Without a stored justification for this pair, the reason is left unset, so a
                    ' new absence starts unjustified.
                    If justificacoes.TryGetValue(Tuple.Create(aluno.Key, tipoFalta), motivo) Then falta.Fk_MotivoJustificacaoFalta = motivo
                    ' Each row is saved by its own call, after the delete has already run.
                    falta.Save(BriteRix.DAL.UtilService.BuildBy(user, ip, 50))
                Next
            Next

            Dim log As New LogService(user, ip)
            ' Pairs are written in the dictionary's enumeration order. For summary 40 with {12:
            ' [1, 3], 15: [2]}, the text ends "40: 12 (1, 3); 15 (2)".
            log.SetLog(origem, "Faltas do sumário de atividade não letiva " & pkSumario & ": " & String.Join("; ", dFaltas.Select(Function(x) x.Key & " (" & String.Join(", ", x.Value) & ")")))
        End Sub

    End Class

End Namespace
