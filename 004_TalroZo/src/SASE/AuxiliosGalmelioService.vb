Namespace SASE
    ''' <summary>
    ''' The social services' helpers that the finance screens call; its log is the SASE log of LogsService.
    ''' </summary>
    Public Class AuxiliosGalmelioService

        Public Sub SaveLog(ByVal DescricaoLog As String, ByVal FKPKTabela As Integer, ByVal ValorInicial As String, ByVal Alteracoes As String,
                           ByVal AnoEconomico As Integer, ByVal AnoLetivo As String, ByVal Utilizador As String)
            Call (New LogsService).SaveLog(DescricaoLog, FKPKTabela, ValorInicial, Alteracoes, AnoEconomico, AnoLetivo, Utilizador)
        End Sub

    End Class
End Namespace
