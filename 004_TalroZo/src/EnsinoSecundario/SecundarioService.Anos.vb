Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
    Partial Public Class SecundarioService

        ''' <summary>
        ''' In how many years of the class's course the subject has teaching hours (its curricular distribution with load
        ''' greater than 0, as DaListaAnosQueDisciplinaNaoTem counts them): 1 for a one-year subject, 2 for a biennial one, 0
        ''' when the course does not have it.
        ''' </summary>
        Public Function DaListaAnosQueDisciplinaSoEstaNoCurso(pkTurma As Integer, fkDisciplina As Integer) As Integer
            Dim cursos = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName).
                From(DALENSINOBASICO.OfertaCurricular.Schema).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r.Try(0, 0)).Where(Function(x) x > 0).ToList()
            If cursos.Count = 0 Then Return 0
            Return DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName).
                From(DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).In(cursos).
                And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina).
                And(DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria).IsGreaterThan(0).
                ExecuteDataSet().Tables(0).Rows.Count
        End Function

    End Class
End Namespace
