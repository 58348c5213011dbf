Namespace Responses

    ''' <summary>
    ''' The outcome of a service call: Ok, and a message (the error when not Ok).
    ''' </summary>
    Public Class Result

        Public Property Ok As Boolean
        Public Property Message As String

        Public Shared Function FromOk() As Result
            Return New Result With {.Ok = True, .Message = ""}
        End Function

        Public Shared Function FromError(message As String) As Result
            Return New Result With {.Ok = False, .Message = message}
        End Function

    End Class

    ''' <summary>
    ''' A result that carries a value when Ok.
    ''' </summary>
    Public Class Result(Of T)
        Inherits Result

        Public Property Value As T

        Public Overloads Shared Function FromOk(value As T) As Result(Of T)
            Return New Result(Of T) With {.Ok = True, .Message = "", .Value = value}
        End Function

        Public Overloads Shared Function FromError(message As String) As Result(Of T)
            Return New Result(Of T) With {.Ok = False, .Message = message}
        End Function

    End Class

End Namespace
