''' <summary>
''' Generic result envelope that pairs a payload with a success flag and a message; FromValid sets
''' OK and leaves Message Nothing, and FromError keeps the payload alongside the error text.
''' </summary>
Public Class ApiResponses(Of T)
    Public Property Data As T
    Public Property Message As String
    Public Property OK As Boolean

    Public Shared Function FromValid(d As T) As ApiResponses(Of T)
        Return New ApiResponses(Of T) With {.Data = d, .OK = True}
    End Function

    Public Shared Function FromError(d As T, erro As String) As ApiResponses(Of T)
        Return New ApiResponses(Of T) With {.Data = d, .OK = False, .Message = erro}
    End Function

End Class

''' <summary>
''' Non-generic shape that ParseApiResponse deserializes from a body that came back with status 200.
''' </summary>
Public Class ApiResponse
    Public Property OK As Boolean
    Public Property Message As String
End Class
