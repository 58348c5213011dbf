Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>The student's latest enrolment (the one of the latest school year); 0 when there is none.</summary>
        Public Function GetPKMatricula(pkAluno As Integer) As Integer
            Return DB.Select("TOP 1 " & Matricula.Pk_MatriculaColumn.QualifiedName) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                .OrderDesc(Turma.AnoLectivoColumn.QualifiedName, Matricula.Pk_MatriculaColumn.QualifiedName) _
                .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>The student's enrolment in that school year; 0 when there is none.</summary>
        Public Function GetPKMatricula(pkAluno As Integer, anoLectivo As Integer) As Integer
            Return DaIDMatriculaPeloAnoLectivo(pkAluno, anoLectivo)
        End Function

        ''' <summary>Whether the enrolment passes the year: one of its lines is marked TransitaAno.</summary>
        Public Function VerificaAlunoTransitouPelaMatricula(pkMatricula As Integer) As Boolean
            Return VerificaTransitaParaVariosAlunos({pkMatricula})(pkMatricula)
        End Function

        ''' <summary>For each enrolment given, whether it passes the year (see above); every key given is in the result.</summary>
        Public Function VerificaTransitaParaVariosAlunos(pksMatricula As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim result = pksMatricula.Distinct.ToDictionary(Function(pk) pk, Function(pk) False)
            If result.Count = 0 Then Return result
            Using dt = DB.Select(LinhaMatricula.Columns.Fk_Matricula) _
                    .From(LinhaMatricula.Schema) _
                    .Where(LinhaMatricula.Columns.Fk_Matricula).In(result.Keys.ToList) _
                    .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(True) _
                    .ExecuteDataSet().Tables(0)
                For Each pk In dt.Distinct(Of Integer)(LinhaMatricula.Columns.Fk_Matricula)
                    result(pk) = True
                Next
            End Using
            Return result
        End Function

    End Class
End Namespace
