Namespace DAL
    Public Class ApoiosService

    End Class
End Namespace
