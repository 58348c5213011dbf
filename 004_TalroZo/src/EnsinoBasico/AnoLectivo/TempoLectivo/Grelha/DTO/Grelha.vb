Namespace EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO
    ''' <summary>
    ''' A named timetable grid of a school year: whether its lesson times are set automatically, and
    ''' then how many minutes a period lasts (read from D_AnoLectivoGrelha by column name).
    ''' </summary>
    Public Class Grelha
        Public Property Grelha As String
        Public Property AnoLectivo As Integer
        Public Property AutomatismoActivado As Boolean
        Public Property MinutosPorTempo As Integer
    End Class
End Namespace
