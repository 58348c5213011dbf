Partial Public Class UtilzadoresService

    ''' <summary>
    ''' An external user's login (e-mail) with the kinship to the student it was given for.
    ''' </summary>
    Public Class EmailsEE
        Public Property Email As String
        Public Property Parentesco As String
    End Class

End Class
