' Groups a class with its start and end dates and the subjects taught in it, each subject carrying
' its own class key back to that class.
Namespace DALDTOs
Public Class DTOTurmaParaHoraExtra
    Public Property PK_Turma As Integer
    Public Property Designacao As String = ""
    ''' <summary>
    ''' Nothing for a Date gives Date.MinValue, meaning no date was set.
    ''' </summary>
    Public Property DataInicio As Date = Nothing
    Public Property DataFim As Date = Nothing
    ''' <summary>
    ''' Starts as an empty list, so subjects can be added without creating it first.
    ''' </summary>
    Public Property Disciplinas As New List(Of DTODisciplinaParaHoraExtra)

End Class

Public Class DTODisciplinaParaHoraExtra

    Public Property PK_Disciplina As Integer
    Public Property Nome As String = ""

    Public Property PK_Turma As Integer

End Class
End Namespace
