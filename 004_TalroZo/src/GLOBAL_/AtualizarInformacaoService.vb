Imports InovarDal.Utils

Namespace GLOBAL_

    ''' <summary>
    ''' The requests of students and guardians to update the student's identification, kept as models in the
    ''' NewModelPersistence store under "PedirAlteracaoDeIdentifcacao#" and the student, as the renewal's requests
    ''' (AtualizarInformacaoRenovacaoService) are kept under "PedirAlteracaoDeIdentifcacaoRenovacao#" (no file shows
    ''' the plain requests' key; it follows the renewal's).
    ''' </summary>
    Public Class AtualizarInformacaoService

        Public Const PrefixoPedido As String = "PedirAlteracaoDeIdentifcacao#"

        ''' <summary>A request to update a student's data, pending until validated.</summary>
        Public Class PedidoAtualizacao
            Public Property Pendente As Boolean
            Public Property DadosAluno As New DadosAlunoPedido
        End Class

        ''' <summary>The student's data the request was submitted with.</summary>
        Public Class DadosAlunoPedido
            Public Property DataSubmissao As Date
        End Class

        ''' <summary>
        ''' Every update request stored (pending or not), by key; the renewal's requests are not among them.
        ''' </summary>
        Public Shared Function GetUpdateHangingRequest() As Dictionary(Of String, PedidoAtualizacao)
            Return NewModelPersistence.DeSerializeModelsByPrefix(Of PedidoAtualizacao)(PrefixoPedido)
        End Function

    End Class

End Namespace
