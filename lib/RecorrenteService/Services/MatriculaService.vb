Imports InovarRecorrenteDAL.DAL
Imports SubSonic

Namespace Services
    Public Class MatriculaService

        ''' <summary>
        ''' The key of the student's enrolment in the class, or 0 when the student has none there.
        ''' </summary>
        Public Function DaIDMatriculaAluno(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Integer
            ' Grouping collapses the enrolment's many lines in the class (one per subject shift)
            ' into one row per enrolment.
            Dim Resultado As DataSet = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy),
                                                 New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                                 New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy)) _
                .From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(IDTurma) _
                .And(Matricula.Fk_AlunoColumn).IsEqualTo(IDAluno).ExecuteDataSet()

            If Resultado.Tables(0).Rows.Count = 0 Then
                Return 0
            End If

            ' When the student has more than one enrolment with lines in the class, the first row
            ' returned wins. No ordering is applied, so which enrolment that is depends on the
            ' database.
            Return CInt(Resultado.Tables(0).Rows(0)("IDMatricula"))
        End Function

    End Class
End Namespace
