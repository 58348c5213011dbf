''' <summary>
''' The charts of a school year's results, year by year.
''' </summary>
Public Class GraficoAnoGlobal

    ''' <summary>
    ''' How a school year did in a period: students with a grade, and the shares of negative and
    ''' positive grades.
    ''' </summary>
    Public Class AnoAproveitamento
        Public Property OrdemPeriodo As Integer
        Public Property OrdemAno As Integer
        Public Property Contador As Integer
        Public Property PercentagemNega As Double
        Public Property PercentagemPosi As Double
    End Class

End Class
