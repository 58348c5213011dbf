Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' The student's enrolments in the course (in classes with an offer of it), each with its class and date. With an
        ''' enrolment given (pkMatricula), only the enrolments dated up to that one's date; 0 gives them all.
        ''' </summary>
        Public Function ListarMatriculasDoAlunoAteMatricula(pkAluno As Integer, pkCurso As Integer, pkMatricula As Integer) As List(Of MatriculaAlunoCursoTurma)
            Dim pks As List(Of Integer)
            Using dt = DB.Select("DISTINCT " & Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula") _
                    .From(Matricula.Schema) _
                    .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                    .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                    .ExecuteDataSet().Tables(0)
                pks = dt.Distinct("PK_Matricula")
            End Using
            Dim mats = pks.Select(Function(pk) GetAlunoCursoTurma(pk)).ToList()
            If pkMatricula = 0 Then Return mats
            Dim ate As Date = GetAlunoCursoTurma(pkMatricula).DataMatricula
            Return mats.Where(Function(m) m.DataMatricula <= ate).ToList()
        End Function

    End Class
End Namespace
