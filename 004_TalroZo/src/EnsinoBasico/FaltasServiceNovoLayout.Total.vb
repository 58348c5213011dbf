Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class FaltasServiceNovoLayout

        ''' <summary>
        ''' The absences of the enrolments by kind, subject and option group between the dates (both included), every
        ''' kind counted, under the names the vocational report (mapa 056) gives. With dadosTotal the curricular
        ''' additions' stored totals are merged in, as the five-argument DaListaNumeroFaltas does; without it (as the
        ''' report passes) only the recorded absences count.
        ''' </summary>
        Public Function DaListaNumeroFaltas(MatriculasList As IEnumerable(Of Integer), dataInicio As Date, dataFim As Date, idsDisciplinas As IEnumerable(Of Integer), dadosTotal As Boolean) As DataTable
            Dim matriculas = MatriculasList.Distinct().ToList()
            Dim disciplinas = idsDisciplinas.Distinct().ToList()
            If dadosTotal Then Return DaListaNumeroFaltas(matriculas, dataInicio, dataFim, disciplinas, False)

            Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(MatriculaFaltum.Fk_TipoFaltaColumn, "Faltas", SubSonic.AggregateFunction.Count),
                                            New SubSonic.Aggregate(MatriculaFaltum.Fk_TipoFaltaColumn, "Fk_TipoFalta", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy)).
                From(MatriculaFaltum.Schema).
                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(LinhaMatricula.Columns.Fk_Matricula).In(If(matriculas.Count = 0, New List(Of Integer) From {0}, matriculas)).
                And(MatrizCurricular.Columns.Fk_Disciplina).In(If(disciplinas.Count = 0, New List(Of Integer) From {0}, disciplinas)).
                And(MatriculaFaltum.Columns.DataFalta).IsBetweenAnd(dataInicio.Date, dataFim.Date).
                ExecuteDataSet().Tables(0)
            dt.AcceptChanges()
            Return dt
        End Function

    End Class
End Namespace
