Namespace DAL
    Partial Public Class MatriculaService

        ''' <summary>
        ''' As GetLinhaMatriculasModulosComNotas, for a summary not saved yet: the enrolment lines with a
        ''' non-zero grade in the module distribution given (one entry per graded module row).
        ''' </summary>
        Public Function GetLinhaMatriculasModulosComNotas_SemSumario(ByVal IDDistribuicaoModulo As Integer) As List(Of Integer)
            Dim dt As DataSet = DB.Select(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).From(LinhaMatriculaModulo.Schema) _
                .Where(LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo).IsEqualTo(IDDistribuicaoModulo) _
                .And(LinhaMatriculaModulo.Columns.Nota).IsNotEqualTo(0).ExecuteDataSet()
            Dim ListaLinhas As New List(Of Integer)
            For Each drr As DataRow In dt.Tables(0).Rows
                If drr("FK_LinhaMatricula") IsNot DBNull.Value Then ListaLinhas.Add(CInt(drr("FK_LinhaMatricula")))
            Next
            Return ListaLinhas
        End Function

    End Class
End Namespace
