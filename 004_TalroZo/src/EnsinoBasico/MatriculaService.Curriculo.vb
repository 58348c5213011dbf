Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>
        ''' The subjects added to the curricula of the class's enrolments (AdicaoCurriculoAluno): one entry
        ''' per enrolment and subject.
        ''' </summary>
        Public Function GetAdicaoCurricular(pkTurma As Integer) As List(Of DTOMatriculaDisciplina)
            ' The aliases give the columns fixed names for the row lookups below, and the inner
            ' join keeps only additions whose enrolment belongs to the given class.
            Dim dt As DataTable = DB.Select(AdicaoCurriculoAluno.Columns.Fk_Matricula & " Fk_Matricula", AdicaoCurriculoAluno.Columns.Fk_Disciplina & " Fk_Disciplina").
                From(AdicaoCurriculoAluno.Schema).
                InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0)
            ' Each row becomes a (discipline, enrolment) tuple, and a missing value reads as 0.
            ' Tuples compare by value, so Distinct folds repeated pairs: two rows with enrolment
            ' 12 and discipline 7 give one DTOMatriculaDisciplina(7, 12), built with discipline
            ' first and enrolment second.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(r.Try("Fk_Disciplina", 0), r.Try("Fk_Matricula", 0))).Distinct().
                Select(Function(x) New DTOMatriculaDisciplina(x.Item1, x.Item2)).ToList()
        End Function

        ''' <summary>The curricular matrix of a grade line (through its enrolment line, shift and curricular offer); 0 when there is none.</summary>
        Public Function DaIDMatrizCurricularPelaLinhaMatriculaNota(pkLinhaMatriculaNota As Integer) As Integer
            ' The grade line reaches its matrix through enrolment line, shift offer and curricular
            ' offer, all as inner joins. A break in any link yields no row, so the first cell
            ' falls back to its default. The qualified name pins the selected column to the
            ' MatrizCurricular table among the joined ones.
            Return DB.Select(MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName).From(LinhaMatriculaNota.Schema).
                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNota.Fk_LinhaMatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).IsEqualTo(pkLinhaMatriculaNota).
                ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
        End Function

        ''' <summary>The same for a mid-term grade line.</summary>
        Public Function DaIDMatrizCurricularPelaLinhaMatriculaNotaIntercalar(pkLinhaMatriculaNotaIntercalar As Integer) As Integer
            ' The join path is the same as for ordinary grade lines, and only the starting table
            ' and its key differ, so a change to one chain usually needs the other.
            Return DB.Select(MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName).From(LinhaMatriculaNotasIntercalare.Schema).
                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(LinhaMatriculaNotasIntercalare.Columns.Pk_LinhaMatriculaNotasIntercalares).IsEqualTo(pkLinhaMatriculaNotaIntercalar).
                ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
        End Function

    End Class

End Namespace
