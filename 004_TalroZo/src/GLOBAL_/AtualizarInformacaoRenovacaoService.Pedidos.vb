Namespace GLOBAL_
    Partial Public Class AtualizarInformacaoRenovacaoService

        ''' <summary>
        ''' The guardian's request to update the student's data kept under that key (e.g.
        ''' "PedirAlteracaoDeIdentifcacaoRenovacao#student#year"), by its key; empty when there is none. The requests
        ''' are kept in the model store (NewModelPersistence), as the renewal requests are.
        ''' </summary>
        Public Shared Function GetUpdateRequestByKey(key As String) As Dictionary(Of String, DALDTOs.PedidoAlteracaoIdentificacao)
            Dim res As New Dictionary(Of String, DALDTOs.PedidoAlteracaoIdentificacao)
            If String.IsNullOrEmpty(key) Then Return res
            Dim pedido = NewModelPersistence.DeSerializeModel(Of DALDTOs.PedidoAlteracaoIdentificacao)(key)
            If pedido IsNot Nothing Then res(key) = pedido
            Return res
        End Function

    End Class
End Namespace
