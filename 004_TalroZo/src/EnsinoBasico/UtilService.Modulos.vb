Namespace EnsinoBasico
    Partial Public Class UtilService

        ''' <summary>
        ''' The audit text ("user ip") a module writes, within the 50 characters of the audit
        ''' columns (CreatedBy/ModifiedBy).
        ''' </summary>
        Public Shared Function BuildBySubSonic(user As String, ip As String, modulo As Enumerados.Modulos) As String
            Return BuildBySubSonic(user, ip, 50)
        End Function

    End Class
End Namespace
