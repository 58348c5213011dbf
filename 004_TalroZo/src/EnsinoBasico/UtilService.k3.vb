Namespace EnsinoBasico
    Partial Public Class UtilService
        ''' <summary>
        ''' The "user ip" stamp of a change to a record of the given kind, as BuildBySubSonic builds it for the usual
        ''' 50-character ModifiedBy columns; the kind names the subject of the change, not a length.
        ''' </summary>
        Public Shared Function BuildBySubSonic(user As String, ip As String, entidade As EnumEntidadesLog) As String
            Return BuildBySubSonic(user, ip, 50)
        End Function
    End Class
End Namespace
