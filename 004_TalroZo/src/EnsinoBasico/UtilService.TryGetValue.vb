Namespace EnsinoBasico
    Partial Public Class UtilService
        ''' <summary>The value as T, or T's default (Nothing for a text) when it is Nothing, DBNull or does not convert.</summary>
        Public Overloads Shared Function TryGetValue(Of T)(ByVal Valor As Object) As T
            Return TryGetValue(Of T)(Valor, Nothing)
        End Function
    End Class
End Namespace
