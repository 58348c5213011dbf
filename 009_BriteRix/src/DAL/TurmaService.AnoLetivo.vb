Namespace DAL
Partial Public Class TurmaService

    ''' <summary>The school year of the class (M_Turma.AnoLectivo), as TurmaWebService.GetAnoLetivoTurma reads it.</summary>
    Public Function GetAnoLetivoTurma(ByVal IDTurma As Integer) As Integer
        Return New TurmaWebService().GetAnoLetivoTurma(IDTurma)
    End Function

End Class
End Namespace
