Namespace EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO
    ''' <summary>
    ''' One period of a timetable grid: its number and its start and end times (read from
    ''' D_AnoLectivoGrelha by column name; key 0 for a period the grid does not hold yet).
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
