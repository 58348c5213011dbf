Imports Faturacao.ExternalServices.Domain
Imports Faturacao.ExternalServices.Multibanco

Namespace Services

    ''' <summary>
    ''' Stands in for the billing service (a billing server that is not rebuilt here): every request is
    ''' refused with a message and no document, reference or print is produced.
    ''' </summary>
    Public Class FaturacaoService

        Public Const Indisponivel As String = "O serviço de faturação não está disponível."

        ''' <summary>The printed document; Nothing, since the billing service is not available.</summary>
        Public Function ImprimirDocumento(baseDados As String, idDocumento As String) As Byte()
            Return Nothing
        End Function

        Public Function GeraRefenciaMB_PreInscricao(ano As Integer, valor As Decimal, idPretensao As Integer, descricao As String) As APIResponse(Of GenericMBConfig)
            Return New APIResponse(Of GenericMBConfig) With {.Success = False, .Message = Indisponivel}
        End Function

        Public Function FaturarPreInscricao(baseDados As String, valor As Decimal, candidato As CandidaturasDadosFaturar) As APIResponse(Of Documento)
            Return New APIResponse(Of Documento) With {.Success = False, .Message = Indisponivel}
        End Function

    End Class

End Namespace
