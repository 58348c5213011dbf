Namespace Pessoal
    ''' <summary>The codes the staff records use.</summary>
    Public Class BuscaDadosPessoal

        ''' <summary>
        ''' The staff's identity document types (Pessoal.TipoIdentificacao), valued as ValidadorPessoalService checks
        ''' them: 1 identity card (BI), 6 citizen card (CC).
        ''' </summary>
        Public Enum TipoDocumentoPessoal
            BI = 1
            CC = 6
        End Enum

    End Class
End Namespace
