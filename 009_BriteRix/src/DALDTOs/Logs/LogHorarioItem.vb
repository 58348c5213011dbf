Imports MilaLia.Core.Shared

Namespace DALDTOs.Logs
    ''' <summary>
    ''' A timetable log entry (D_Log of a deleting of lessons) with its details: the application, the deleted lessons as
    ''' JSON (Obj), the teacher, class, class year and the dates of the deleted period, when they were recorded.
    ''' </summary>
    Public Class LogHorarioItem
        Public Property Id As Integer
        Public Property Tipo As String
        Public Property Description As String
        Public Property IP As String
        Public Property CreatedBy As String
        Public Property CreatedOn As Date
        Public Property Aplicacao As AppItem
        Public Property Obj As Object
        Public Property Professor As String
        Public Property Turma As String
        Public Property AnoTurma As String
        Public Property DataInicio As Date?
        Public Property DataTermo As Date?
    End Class
End Namespace
