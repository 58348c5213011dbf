Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' Student id to name, for the students found (ids repeated or not found are left out).
        ''' </summary>
        Public Shared Function DaNomesPelosIDsAlunos(idsAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            ' A null argument is treated as empty, and Distinct keeps each id once in the IN list.
            Dim ids = If(idsAlunos, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            ' With no ids, the method returns an empty dictionary without querying.
            If ids.Count = 0 Then Return res
            ' Ids with no matching row produce no row here, so they are absent from the result.
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Nome) _
                     .From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ids) _
                     .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' Assigning through the indexer means a repeated id overwrites its entry instead
                ' of throwing as Add would.
                res(r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = r.Try(DALIDENT.IdentAluno.Columns.Nome, "")
            Next
            Return res
        End Function

    End Class
End Namespace
