Namespace API.SIGEWeb.Models

    ''' <summary>
    ''' A reply of the SIGE API that carries a value (Value is Nothing when Ok is False).
    ''' </summary>
    Public Class ApiSigeResult(Of T)
        Inherits ApiSigeResult

        Public Property Value As T

        Public Shared Shadows Function FromError(ByVal msg As String) As ApiSigeResult(Of T)

            Return New ApiSigeResult(Of T) With {.Ok = False, .Message = msg}

        End Function

    End Class

End Namespace
