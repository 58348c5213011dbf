' The constructor fills both log lists with empty lists, so callers can append to them at once.
' The derived class adds nothing and gets that setup from the inherited constructor.
Namespace DALDTOs
Public Class PedidoAlteracaoIdentificacaoRenovacaoDepachado

    Public Property Pendente As Boolean

    Public Property AtualizacaoSimples As Boolean

    ''' <summary>
    ''' The constructor leaves DadosAluno as Nothing, unlike the two lists, so check it before use.
    ''' </summary>
    Public Property DadosAluno As DadosIdentificacao

    Public Property LogsPedidos As List(Of DadosIdentificacao)
    Public Property LogsValidacoes As List(Of DadosIdentificacao)

    Public Sub New()
        LogsPedidos = New List(Of DadosIdentificacao) 'arrays para guardar os historicos de pedidos e validações
        LogsValidacoes = New List(Of DadosIdentificacao)
    End Sub

End Class


Public Class PedidoAlteracaoIdentificacaoRenovacao
    Inherits PedidoAlteracaoIdentificacaoRenovacaoDepachado


End Class
End Namespace
