Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class TurmaService

    ''' <summary>
    ''' DaListaTurmasDisponiveis with each class's school year and course (_FKAnoTurma, _FKCurso), and its year
    ''' named as UtilService.GetDescricaoAnoCurricular names it under the AnoCurricular123 setting.
    ''' </summary>
    Public Function DaListaTurmasDisponiveis(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer,
                                             ByVal SistemaEnsino As Integer, ByVal AnoCurricular123 As Boolean) As List(Of DTOTurmas)
        ' The three-argument overload chooses the classes and their order, and this method only
        ' fills in year and course on those same objects. The list it returns is the same
        ' instance.
        Dim ListaTurmas As List(Of DTOTurmas) = DaListaTurmasDisponiveis(IDEscola, AnoLectivo, SistemaEnsino)
        ' With no classes there are no keys for the IN clause below, so the query is skipped.
        If ListaTurmas.Count = 0 Then Return ListaTurmas

        ' Grouping on class, year and course turns the offer, distribution and matrix joins into
        ' one row per distinct course of each listed class. A class with no offer reaching a
        ' curricular matrix gets no row at all.
        Dim dt As DataTable = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                                        New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy)) _
                                .From(Turma.Schema) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .Where(Turma.Columns.Pk_Turma).In(ListaTurmas.Select(Function(t) t.PK_Turma).ToList()) _
                                .ExecuteDataSet.Tables(0)
        ' A class of several courses keeps the first.
        Dim anoCurso As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
        For Each r As DataRow In dt.Rows
            Dim idTurma = r.Try(Of Integer)("IDTurma", 0)
            ' The query has no ORDER BY, so the "first" course is the first row the database
            ' returns. For example, rows (7, 10, 3) then (7, 10, 4) give class 7 the pair (10, 3).
            If Not anoCurso.ContainsKey(idTurma) Then anoCurso(idTurma) = Tuple.Create(r.Try(Of Integer)("IDAno", 0), r.Try(Of Integer)("IDCurso", 0))
        Next

        For Each t In ListaTurmas
            Dim ac As Tuple(Of Integer, Integer) = Nothing
            ' A class with no row keeps whatever year, course and Ano_Turma the overload gave it.
            If Not anoCurso.TryGetValue(t.PK_Turma, ac) Then Continue For
            t._FKAnoTurma = ac.Item1
            t._FKCurso = ac.Item2
            ' This overwrites the overload's Ano_Turma with the description of the year key under
            ' the chosen AnoCurricular123 form.
            t.Ano_Turma = UtilService.GetDescricaoAnoCurricular(ac.Item1, AnoCurricular123)
        Next
        Return ListaTurmas
    End Function

End Class
End Namespace
