Namespace EnsinoBasico
    Partial Public Class EstatutoAlunoService

        ''' <summary>
        ''' The recovered absences of each enrolment in each subject (curricular matrix) given, as
        ''' DaTotalFaltasRecuperadasByMatricula sums them for one.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByMatriculas(pkMatriculas As List(Of Integer), pkMatrizesCurriculares As List(Of Integer), minutosTempoLectivo As Integer) As List(Of TotalFaltasRecuperadas)
            Dim res As New List(Of TotalFaltasRecuperadas)
            For Each pkMatricula In pkMatriculas.Distinct()
                For Each pkMatriz In pkMatrizesCurriculares.Distinct()
                    res.Add(DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatriz, minutosTempoLectivo))
                Next
            Next
            Return res
        End Function

    End Class
End Namespace
