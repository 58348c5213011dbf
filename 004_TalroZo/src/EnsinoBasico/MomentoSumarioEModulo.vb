Namespace EnsinoBasico
    ''' <summary>
    ''' A summarised lesson moment of a subject (day, start and end hours) with the vocational module it belongs to.
    ''' </summary>
    Public Class MomentoSumarioEModulo
        Public Property Dia As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property MatrizModuloId As Integer
    End Class
End Namespace
