Namespace EnsinoBasico
    ''' <summary>
    ''' A school of the group with the teachers who teach there in a school year.
    ''' </summary>
    Public Class EscolaDocente
        Public Property PK_EscolaAgrupamento As Integer
        Public Property EscolaAgrupamento As String
        Public Property Docentes As List(Of Docente)

        Public Class Docente
            Public Property PK_Professor As Integer
            Public Property Professor As String
        End Class
    End Class
End Namespace
