Namespace EnsinoBasico
    Partial Public Class UtilService

        ''' <summary>
        ''' The audit text ("user ip") of an operation, within the 50 characters of the audit columns, as
        ''' BuildBySubSonic(user, ip, modulo) writes it.
        ''' </summary>
        Public Shared Function BuildBySubSonic(user As String, ip As String, tipo As TipoLog) As String
            Return BuildBySubSonic(user, ip, 50)
        End Function

    End Class
End Namespace
