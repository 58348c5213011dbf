''' <summary>
''' Holds one slot of the timetable grid as start and end strings.
''' </summary>
Public Class GrelhaTempos
    Public Property Inicio As String
    Public Property Fim As String
End Class
