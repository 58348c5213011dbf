' Holds, per internal code, integer-keyed lists of subject grades, each marked valid or not and
' tagged with a component.
Namespace Angola
Public Class DadosAvaliar
    Public Property CodInterno As Integer
    Public Property Disciplinas As New Dictionary(Of Integer, List(Of Disciplina))

Public Class Disciplina
    Public Property IdDisciplina As Integer
    Public Property Nota As Double
    Public Property Valido As Boolean
    Public Property Componente As String

End Class
End Class

End Namespace
