Namespace SASE
    ''' <summary>
    ''' Stands in for the link to the maker's accounting program (its own database, SubSonicProviderContabilidade,
    ''' whose tables are not in the source): it refuses. The social services call it only when the school
    ''' uses that program.
    ''' </summary>
    Partial Public Class ComunicacaoContabilidadeService

        Public Function GetUltimoNumeroDocumentoFolhaCofreContab(ByVal data As Date) As Integer
            Throw Recusa()
        End Function

        Private Shared Function Recusa() As NotSupportedException
            Return New NotSupportedException("O programa de contabilidade não está disponível: os lançamentos não lhe são comunicados.")
        End Function

    End Class
End Namespace
