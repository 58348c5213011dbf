Imports InovarDal

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' The students of the school with those process numbers: process number to student id. A process
        ''' number with no student is left out.
        ''' </summary>
        Public Function DaIdsAlunoPelosProcessos(processos As IEnumerable(Of Integer), idEscola As Integer) As Dictionary(Of Integer, Integer)
            Dim ret As New Dictionary(Of Integer, Integer)
            Dim lista = processos.Distinct().ToList()
            If lista.Count = 0 Then Return ret

            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Pk_IdentAluno) _
                     .From(DALIDENT.IdentAluno.Schema) _
                     .Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).In(lista.Cast(Of Object)().ToArray()) _
                     .And(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(idEscola) _
                     .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ret(r.Try(DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)) = r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)
            Next
            Return ret
        End Function

    End Class
End Namespace
