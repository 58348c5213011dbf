Namespace ParametroAvaliacao
    ''' <summary>
    ''' An assessment parameter and the grade given on it.
    ''' </summary>
    Public Class Formula
        Public Property Parametro As String
        Public Property Nota As String
    End Class
End Namespace
