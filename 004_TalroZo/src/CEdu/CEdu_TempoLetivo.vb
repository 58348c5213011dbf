' Holds a numbered time slot with start and end text. Formatado is built once in the constructor,
' so "08:30" and "09:20" give "08:30-09:20", and it is not refreshed afterwards.
Namespace CEdu
Public Class CEdu_TempoLetivo
    Public Property Tempo As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property Formatado As String

    Public Sub New(tempo As Integer, inicio As String, fim As String)
        Me.Tempo = tempo
        Me.HoraInicio = inicio
        Me.HoraTermo = fim
        Me.Formatado = Me.HoraInicio & "-" & Me.HoraTermo
    End Sub

End Class
End Namespace
