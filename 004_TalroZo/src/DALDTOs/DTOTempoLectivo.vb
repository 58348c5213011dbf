' Two lesson-period records. DTOTempoLectivo carries a key and derives a display range.
' DTOTempoLectivoSimples keeps only the period number and its start and end times.
Namespace DALDTOs

    Public Class DTOTempoLectivo
        Public Property PK_TempoLectivo As Integer
        Public Property Inicio As String
        Public Property Fim As String
        Public Property Tempo As Integer

        Public ReadOnly Property Hora As String
            Get
                ' Joins start and end, so "08:30" and "09:20" give "08:30 - 09:20". A Nothing part
                ' joins as empty, giving " - 09:20".
                Return Me.Inicio & " - " & Fim
            End Get
        End Property

        Public Sub New(pkTempoLectivo As Integer, inicio As String, fim As String, tempo As Integer)
            MyBase.New()
            Me.PK_TempoLectivo = pkTempoLectivo
            Me.Inicio = inicio
            Me.Fim = fim
            Me.Tempo = tempo
        End Sub

    End Class


    Public Class DTOTempoLectivoSimples

        Public Property Tempo As Integer
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        Public Sub New(tempo As Integer, horainicio As String, horatermo As String)
            ' Writes the auto-property backing fields directly instead of going through the
            ' property setters.
            Me._Tempo = tempo
            Me._HoraInicio = horainicio
            Me._HoraTermo = horatermo
        End Sub
    End Class

End Namespace
