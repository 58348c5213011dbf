Namespace DALDTOs
''' <summary>
''' Orders the pupils whose enrolment is to be processed by their current year, then their current class,
''' then by name.
''' </summary>
Public Class ComparadorDTOMatriculasaProcessar
    Implements IComparer(Of DTOMatriculaAProcessar)

    Public Function Compare(ByVal x As DTOMatriculaAProcessar, ByVal y As DTOMatriculaAProcessar) As Integer Implements IComparer(Of DTOMatriculaAProcessar).Compare
        If x.AnoActual <> y.AnoActual Then Return x.AnoActual.CompareTo(y.AnoActual)
        Dim r As Integer = String.Compare(x.TurmaActual, y.TurmaActual, StringComparison.CurrentCulture)
        If r <> 0 Then Return r
        Return String.Compare(x.NomeAluno, y.NomeAluno, StringComparison.CurrentCulture)
    End Function
End Class
End Namespace
