Namespace DAL
    Public Class TurmaWebService

    End Class
End Namespace
