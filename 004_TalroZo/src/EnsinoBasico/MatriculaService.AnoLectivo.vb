Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' The student's enrolment in a class of that school year (the class's year, not the
        ''' enrolment date); 0 when there is none.
        ''' </summary>
        Public Function DaIDMatriculaPeloAnoLectivo(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Integer
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
