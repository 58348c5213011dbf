Namespace DAL
    Public Class ProvasRecuperacaoService

    End Class
End Namespace
