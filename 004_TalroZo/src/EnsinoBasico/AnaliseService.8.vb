Namespace EnsinoBasico
Partial Public Class AnaliseService

End Class
End Namespace
