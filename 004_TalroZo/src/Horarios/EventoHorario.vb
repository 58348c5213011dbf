Namespace Horarios
''' <summary>
''' Plain holder for one timed entry: subject, start and end, a status, and an untyped attached
''' object.
''' </summary>
Public Class EventoHorario
    Public Property Subject As String
    Public Property StartDate As DateTime
    Public Property EndDate As DateTime
    Public Property Status As TalroZo.EnsinoBasico.SumariosService.EventStatus
    Public Property Obj As Object
End Class
End Namespace
