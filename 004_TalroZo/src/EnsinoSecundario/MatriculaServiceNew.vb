' Reports whether a student's most recent enrolment row has the articulated-teaching flag set,
' queried through SubSonic.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario

    Partial Public Class MatriculaServiceNew

        Public Shared Function VerificaUltimaMatriculaArticulado(idAluno As Integer) As Boolean
            ' Sorting by enrolment date, newest first, makes the first row the latest enrolment.
            Dim dt As DataTable = DB.Select(Matricula.Columns.AlunoComEnsinoArticulado).From(Tables.Matricula) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .OrderDesc(Matricula.Columns.DataMatricula) _
                .ExecuteDataSet().Tables(0)
            ' A student with no enrolments gets False.
            If dt.Rows.Count = 0 Then
                Return False
            Else
                ' Reads that first row's flag, passing False as the fallback value.
                Return dt.FirstCell(Of Boolean)(False)
            End If


        End Function


    End Class
End Namespace
