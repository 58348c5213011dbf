' Timetable cell with a day and start and end times kept as strings. DataInicio and DataTermo
' build full dates from these values on each call.
Namespace DALDTOs
Public Class DTOCelulaHorario
    Public Property PK_Horario As Integer
    Public Property Dia As Date
    Public Property HoraInicio As String
    Public Property HoraTermo As String

    Public Sub New(pkHorario As Integer, dia As Date, horaInicio As String, horaTermo As String)
        PK_Horario = pkHorario
        Me.Dia = dia
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
    End Sub

    Public Function DataInicio() As Date
        ' Dia.Date drops any time part of Dia first, so the result depends only on the calendar
        ' day plus the HoraInicio string passed to AddTime.
        Return Dia.Date.AddTime(HoraInicio)
    End Function

    Public Function DataTermo() As Date
        Return Dia.Date.AddTime(HoraTermo)
    End Function
End Class
End Namespace
