' Plain data holder: a student id and subject, plus string results for two phases, each with a
' reappraisal value.
Namespace EnsinoSecundario
Public Class ClassificacaoExame
    Public Property IdAluno As Integer
    Public Property Disciplina As String
    Public Property Fase1 As String
    Public Property Fase1Reapreciacao As String
    Public Property Fase2 As String
    Public Property Fase2Reapreciacao As String


End Class
End Namespace
