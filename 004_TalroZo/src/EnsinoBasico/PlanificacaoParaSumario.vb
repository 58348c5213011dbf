Namespace EnsinoBasico
    ''' <summary>
    ''' A planned content (PlanificacaoConteudos) that a lesson summary covers, with the part of a
    ''' lesson it took (Peso, e.g. 0.5). These are the values the tracking of planned contents reads
    ''' back from D_SumarioPlanificacao.
    ''' </summary>
    Public Class PlanificacaoParaSumario
        Public Property FK_PlanificacaoConteudos As Integer
        Public Property Peso As Double
    End Class
End Namespace
