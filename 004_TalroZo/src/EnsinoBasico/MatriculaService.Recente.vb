Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>The class of the student's latest enrolment (by enrolment date) in that school year; 0 when there is none.</summary>
        Public Function GetFKTurmaAtualAluno(idAluno As Integer, anoLectivo As Integer) As Integer
            Return DB.Select("TOP 1 " & Matricula.Fk_TurmaColumn.QualifiedName) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .OrderDesc(Matricula.DataMatriculaColumn.QualifiedName, Matricula.Pk_MatriculaColumn.QualifiedName) _
                .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>The student's latest enrolment (by enrolment date) in the class; 0 when there is none.</summary>
        Public Function DaIDMatriculaAlunoMaisRecente(idAluno As Integer, idTurma As Integer) As Integer
            Return DB.Select("TOP 1 " & Matricula.Pk_MatriculaColumn.QualifiedName) _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .OrderDesc(Matricula.DataMatriculaColumn.QualifiedName, Matricula.Pk_MatriculaColumn.QualifiedName) _
                .ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
