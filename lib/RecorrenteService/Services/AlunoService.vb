Imports InovarRecorrenteDAL.DAL
Imports SubSonic

Namespace Services
    Public Class AlunoService

        ''' <summary>
        ''' The student's class in the school year as one entry "year#class#IDTurma", from the most
        ''' recent enrolment; an empty list when the student has none that year.
        ''' </summary>
        Public Function DaAnoTurmaAluno(ByVal PKAluno As Integer, ByVal AnoLectivo As Integer) As List(Of String)
            ' An empty list, not Nothing, signals that the student has no class that year.
            Dim Lista As New List(Of String)

            ' Grouping on all six columns collapses the enrolment's many lines (one per subject
            ' shift) into one row per enrolment and class. The descending order on enrolment date
            ' puts the newest enrolment first.
            Dim Ds As DataSet = DB.Select(New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                                          New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                                          New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                          New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                                          New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                                          New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
                .Where(Matricula.Fk_AlunoColumn).IsEqualTo(PKAluno) _
                .And(Turma.AnoLectivoColumn).IsEqualTo(AnoLectivo) _
                .OrderDesc(Matricula.DataMatriculaColumn.QualifiedName).ExecuteDataSet()

            If Ds.Tables(0).Rows.Count = 0 Then
                Return Lista
            End If

            ' Only the first row is used, so the most recent enrolment date decides the class.
            ' When two rows share that date, the database's row order decides.
            Dim Row As DataRow = Ds.Tables(0).Rows(0)
            Dim Ano As String = If(Row("Ano") Is DBNull.Value, "", CStr(Row("Ano")))
            Dim NomeTurma As String = If(Row("Turma") Is DBNull.Value, "", CStr(Row("Turma")))
            Dim IDTurma As Integer = If(Row("IDTurma") Is DBNull.Value, 0, CInt(Row("IDTurma")))

            ' A null class key leaves the list empty. Null year or class names become "", so year
            ' "10", class "B" and key 57 give "10#B#57".
            If IDTurma <> 0 Then
                Lista.Add(Ano & "#" & NomeTurma & "#" & CStr(IDTurma))
            End If

            Return Lista
        End Function

    End Class
End Namespace
