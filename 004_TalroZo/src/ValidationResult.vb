''' <summary>
''' The outcome of a check or of an operation: whether it passed, and the message to show when it did not
''' (or a note when it did).
''' </summary>
Public Class ValidationResult

    Public Property IsValid As Boolean
    Public Property Message As String

    Public Sub New(isValid As Boolean, message As String)
        Me.IsValid = isValid
        Me.Message = message
    End Sub

    Public Shared Function ValidResult() As ValidationResult
        Return New ValidationResult(True, "")
    End Function

    Public Shared Function NotValidResult(message As String) As ValidationResult
        Return New ValidationResult(False, message)
    End Function

End Class

''' <summary>
''' An outcome that also carries what the operation produced (ResultObject), also when it did not pass,
''' so that the caller can show what was read so far.
''' </summary>
Public Class ValidationResult(Of T)
    Inherits ValidationResult

    Public Property ResultObject As T

    Public Sub New(isValid As Boolean, message As String, resultObject As T)
        MyBase.New(isValid, message)
        Me.ResultObject = resultObject
    End Sub

    Public Shared Shadows Function ValidResult(resultObject As T, Optional message As String = "") As ValidationResult(Of T)
        Return New ValidationResult(Of T)(True, message, resultObject)
    End Function

    Public Shared Shadows Function NotValidResult(message As String, resultObject As T) As ValidationResult(Of T)
        Return New ValidationResult(Of T)(False, message, resultObject)
    End Function

End Class
