' Holds one decoded log entry: its IP, payload, author and creation time.
Namespace EducacaoFormacaoAdultos
    Public Class LogItem
        Property IP As String
        Property Obj As Object
        Property CreatedBy As String
        Property CreatedOn As DateTime
    End Class
End Namespace
