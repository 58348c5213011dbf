Namespace Pessoal
''' <summary>
''' The outcome of copying a timetable to several staff members: the keys copied and those that failed.
''' </summary>
Public Class CopiarHorarioResult
    Public Property Sucess As List(Of Integer)
    Public Property Failed As List(Of Integer)
End Class
End Namespace
