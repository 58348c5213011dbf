Imports MilaLia.Core.Extensions.Data
Imports BriteRix

Namespace GLOBAL_.Profissional
''' <summary>
''' The course offer of the profissional application's classes and the curricular matrices of their offers.
''' </summary>
Public Class ProfissionalCursoService

    ''' <summary>
    ''' The class's course offer number (Turma.NumeroOfertaCurso); 0 for an unknown class.
    ''' </summary>
    Public Function GetNumeroOfertaCurso(idTurma As Integer) As Integer
        Return DAL.DB.Select(DAL.Turma.Columns.NumeroOfertaCurso).From(DAL.Turma.Schema) _
                  .Where(DAL.Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' The curricular matrix of each curricular offer, through the offer's curricular distribution; offers
    ''' without one are left out.
    ''' </summary>
    Public Shared Function GetIdsMatrizesCurricularesByIdsOfertasCurriculares(idsOfertasCurriculares As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)
        If idsOfertasCurriculares Is Nothing OrElse Not idsOfertasCurriculares.Any() Then Return result
        Dim dt As DataTable = DAL.DB.Select(DAL.OfertaCurricular.Columns.Pk_OfertaCurricular, DAL.DistribuicaoCurricular.Columns.Fk_MatrizCurricular) _
                                 .From(DAL.OfertaCurricular.Schema) _
                                 .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                 .Where(DAL.OfertaCurricular.Columns.Pk_OfertaCurricular).In(idsOfertasCurriculares.Distinct().ToList()) _
                                 .ExecuteDataSet.Tables(0)
        For Each r As DataRow In dt.Rows
            result(r.Try(DAL.OfertaCurricular.Columns.Pk_OfertaCurricular, 0)) = r.Try(DAL.DistribuicaoCurricular.Columns.Fk_MatrizCurricular, 0)
        Next
        Return result
    End Function

End Class
End Namespace
