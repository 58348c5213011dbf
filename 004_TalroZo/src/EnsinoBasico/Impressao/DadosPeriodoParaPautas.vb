' Holds one period's description and dates for printing; the constructor fills all five
' properties, which stay publicly settable afterwards.
Namespace EnsinoBasico.Impressao
    Public Class DadosPeriodoParaPautas
        Public Property DescricaoPeriodo As String

        Public Property DataInicio As DateTime

        Public Property DataInicioPeriodo As DateTime

        Public Property DataTermo As DateTime

        Public Property DataMaxSituacaoEF As DateTime


        ''' <summary>
        ''' Parameter order differs from property order: the last argument sets DataInicioPeriodo,
        ''' separate from the second argument's DataInicio.
        ''' </summary>
        Public Sub New(ByVal descricao As String, ByVal inicio As DateTime, ByVal termo As DateTime, ByVal maxDataEF As DateTime, ByVal inicioPeriodo As DateTime)
            Me.DescricaoPeriodo = descricao
            Me.DataInicio = inicio
            Me.DataTermo = termo
            Me.DataMaxSituacaoEF = maxDataEF
            Me.DataInicioPeriodo = inicioPeriodo
        End Sub
    End Class
End Namespace
