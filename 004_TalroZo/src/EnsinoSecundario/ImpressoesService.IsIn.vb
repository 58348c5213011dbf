Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>Whether the value is one of those given (MilaLia's IsIn, called on its own inside the maps' code).</summary>
    Private Shared Function IsIn(Of T)(valor As T, ParamArray valores As T()) As Boolean
        Return valores IsNot Nothing AndAlso valores.Contains(valor)
    End Function

End Class
End Namespace
