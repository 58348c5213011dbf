Namespace DAL
    Public Class MISIService

    End Class
End Namespace
