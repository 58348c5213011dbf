Namespace MatriculaQuestionarios

    Partial Public Class MatriculasDadosExtra_Service

        ''' <summary>The stored records of the students in the school year, as GetRegisto reads one student's.</summary>
        Public Shared Function GetRegisto(pksAlunos As List(Of Integer), anoLectivo As Integer) As List(Of MatriculaDadosExtra)
            If pksAlunos Is Nothing OrElse pksAlunos.Count = 0 Then Return New List(Of MatriculaDadosExtra)
            Dim ids = pksAlunos.Distinct().ToList()
            Return GetRegistos(Function(x) x.AnoLetivo = anoLectivo).Where(Function(x) ids.Contains(x.PK_Aluno)).ToList()
        End Function

    End Class

End Namespace
