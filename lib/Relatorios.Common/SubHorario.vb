Namespace SubHorario
    ''' <summary>
    ''' The weekdays a timetable shows: Monday to Saturday, or Monday to Friday.
    ''' </summary>
    Public Enum Tipo
        De2a7
        De2a6
    End Enum

    ''' <summary>
    ''' One line of a class timetable, filled from the timetable listing by column name.
    ''' </summary>
    Public Class DiaHorario
    End Class
End Namespace
