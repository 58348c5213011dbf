Namespace SubEB216_Horario
    ''' <summary>
    ''' A time of a week of a teacher's timetable and the class taught on each weekday.
    ''' </summary>
    Public Class DadosHorario
        Public Property TurnoDescricao As String
        Public Property Turno As String
        Public Property Segunda As String
        Public Property Terca As String
        Public Property Quarta As String
        Public Property Quinta As String
        Public Property Sexta As String
    End Class
End Namespace
