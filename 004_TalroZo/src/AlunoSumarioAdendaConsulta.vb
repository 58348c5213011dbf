''' <summary>
''' Pairs a student identifier with a date and holds no logic.
''' </summary>
Public Class AlunoSumarioAdendaConsulta

    Public Property IdAluno As Integer
    Public Property Data As Date

End Class
