Namespace EnsinoBasico
    ''' <summary>
    ''' The number a joint lesson's summary takes in one of its classes (SumariosService
    ''' .GetNumeracoesSumariosConjuntos): the class and shift as text, e.g. "7A  (T2)", and the number.
    ''' </summary>
    Public Class SumarioConjuntoNumeracao
        Public Property Descricao As String
        Public Property Numero As Integer
    End Class
End Namespace
