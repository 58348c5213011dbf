Namespace DAL
    Public Class CursoService

    End Class
End Namespace
