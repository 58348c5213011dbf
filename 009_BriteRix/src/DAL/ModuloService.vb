Namespace DAL
    Public Class ModuloService

    End Class
End Namespace
