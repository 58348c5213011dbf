Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ModuloService

        ''' <summary>
        ''' For the module lines (M_LinhaMatriculaModulo) of the subject lines given, the code of each
        ''' module that is a UFCD, by module line: the prints show modules by their place when the
        ''' natural order is off, but a UFCD keeps its own code. A module code made only of digits is a
        ''' UFCD's (the national qualifications catalogue numbers its UFCDs); other modules are left out.
        ''' </summary>
        Public Function CheckCodigoModuloUFCD(ByVal IDsLinhaMatricula As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            If IDsLinhaMatricula Is Nothing OrElse Not IDsLinhaMatricula.Any() Then Return res
            Dim dt As DataTable = DB.Select(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn.QualifiedName & " AS IDLinhaModulo",
                                            ModuloCurricular.CodigoColumn.QualifiedName & " AS Codigo") _
                .From(LinhaMatriculaModulo.Schema) _
                .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).In(IDsLinhaMatricula.Distinct().ToList()) _
                .ExecuteDataSet.Tables(0)
            For Each r As DataRow In dt.Rows
                Dim codigo As String = Trim(r.Try(Of String)("Codigo", ""))
                If codigo <> "" AndAlso codigo.All(Function(c) Char.IsDigit(c)) Then res(r.Try(Of Integer)("IDLinhaModulo", 0)) = codigo
            Next
            Return res
        End Function

    End Class
End Namespace
