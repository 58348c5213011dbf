''' <summary>
''' Immutable outcome of a request. SuccessReport gives Success True with empty Details, and
''' FailureReport gives False with the supplied text; the private constructor allows no other way to
''' build one.
''' </summary>
Public Class RequestResult
    Public Shared Function SuccessReport() As RequestResult
        Return New RequestResult(True, "")
    End Function

    Public Shared Function FailureReport(ByVal details As String) As RequestResult
        Return New RequestResult(False, details)
    End Function

    Private Sub New(ByVal successValue As Boolean, ByVal detailsValue As String)
        Me.Success = successValue
        Me.Details = detailsValue
    End Sub

    Public ReadOnly Success As Boolean
    Public ReadOnly Details As String
End Class
