Namespace DTOConsultas
''' <summary>
''' What every enrolment-renewal form (DTORenovacaoMatricula, 9, 10, 12) holds: the enrolment, the
''' school year and class year it renews, when it was last changed, and the remarks.
''' </summary>
Public MustInherit Class AbstractRenovacao
    Public Property FK_Matricula As Integer
    Public Property AnoLectivo As Integer
    Public Property AnoTurma As Integer
    Public Property DataAlteracao As DateTime
    Public Property Obs As String
    ''' <summary>The year the student moves to when he passes (RenovacaoDeMatriculaAlunoLoger.Add sets it).</summary>
    Public Property NextAno As Integer
End Class
End Namespace
