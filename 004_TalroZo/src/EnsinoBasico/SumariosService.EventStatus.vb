Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The state of one timetable event's summary, as GetSummaryEventStatus reads it: filled
        ''' (by the teacher, by the administration, with homework), its key, and missed (the teacher
        ''' could not give it).
        ''' </summary>
        Public Class EventStatus
            Public Property Id As Integer
            Public Property IsFilled As Boolean
            Public Property IsFilledByAdmin As Boolean
            Public Property IsFilledWithTask As Boolean
            Public Property IsMissed As Boolean
        End Class

    End Class
End Namespace
