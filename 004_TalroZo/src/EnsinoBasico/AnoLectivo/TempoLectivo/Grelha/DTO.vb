Namespace EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO

    ''' <summary>
    ''' A timetable grid of a school year (the rows of D_AnoLectivoGrelha under one name): whether its lessons
    ''' are filled in automatically and the minutes of each lesson.
    ''' </summary>
    Public Class Grelha
        Public Property Grelha As String
        Public Property AnoLectivo As Integer
        Public Property AutomatismoActivado As Boolean
        Public Property MinutosPorTempo As String
    End Class

    ''' <summary>
    ''' One lesson period of a grid (a row of D_AnoLectivoGrelha): its number and its start and end times;
    ''' key 0 for a period the grid does not store yet.
    ''' </summary>
    Public Class TempoGrelha
        Public Property PK_AnoLectivoGrelha As Integer
        Public Property AnoLectivo As Integer
        Public Property Tempo As Integer
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Grelha As String

        Public Sub New()
        End Sub

        Public Sub New(pkAnoLectivoGrelha As Integer, anoLectivo As Integer, tempo As Integer, horaInicio As String, horaTermo As String, grelha As String)
            Me.PK_AnoLectivoGrelha = pkAnoLectivoGrelha
            Me.AnoLectivo = anoLectivo
            Me.Tempo = tempo
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.Grelha = grelha
        End Sub
    End Class

End Namespace
