''' <summary>
''' Groups a summary's text, date, schedule, class details and identifiers as plain properties.
''' </summary>
Public Class DadosSumario
    Public Property Texto As String
    Public Property Data As Date
    Public Property Disciplina As String
    Public Property Turno As String
    Public Property Turma As String
    Public Property Modulo As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_professor As Integer
    Public Property KeyAulasConjuntas As String
    Public Property IdAplicacao As Integer
    Public Property IdSumario As Integer
    ''' <summary>
    ''' Each instance creates an empty list, so it is not Nothing unless reassigned.
    ''' </summary>
    Public Property IdsSumarios As New List(Of Integer)
End Class
