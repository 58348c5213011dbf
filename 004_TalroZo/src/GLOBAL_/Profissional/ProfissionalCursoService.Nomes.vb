Imports MilaLia.Core.Extensions.Data
Imports BriteRix

Namespace GLOBAL_.Profissional

    Partial Public Class ProfissionalCursoService

        ''' <summary>
        ''' The course name of each course offer number: the course of the curricular offers of the classes with that
        ''' number (the first found when they name more than one); numbers with no class are left out.
        ''' </summary>
        Public Shared Function GetHashNomesCursosNumeroOfertaCurso(numerosOfertaCurso As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)
            If numerosOfertaCurso Is Nothing OrElse Not numerosOfertaCurso.Any() Then Return result
            Dim dt As DataTable = DAL.DB.Select(DAL.Turma.Columns.NumeroOfertaCurso, DAL.Curso.Columns.Nome) _
                                     .From(DAL.Turma.Schema) _
                                     .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
                                     .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                     .InnerJoin(DAL.Curso.Pk_CursoColumn, DAL.MatrizCurricular.Fk_CursoColumn) _
                                     .Where(DAL.Turma.Columns.NumeroOfertaCurso).In(numerosOfertaCurso.Distinct().ToList()) _
                                     .ExecuteDataSet.Tables(0)
            For Each r As DataRow In dt.Rows
                Dim numero = r.Try(DAL.Turma.Columns.NumeroOfertaCurso, 0)
                If Not result.ContainsKey(numero) Then result(numero) = r.Try(DAL.Curso.Columns.Nome, "")
            Next
            Return result
        End Function

    End Class

End Namespace
