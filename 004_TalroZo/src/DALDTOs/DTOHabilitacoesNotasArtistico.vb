Namespace DALDTOs
    ''' <summary>
    ''' The marks of the articulated artistic 2nd-cycle qualification (DTOHabilitacoes2CicloArticulado.Lista_Notas).
    ''' </summary>
    Public Class DTOHabilitacoesNotasArtistico2Ciclo
    End Class

    ''' <summary>
    ''' The marks of the articulated artistic 3rd-cycle qualification (DTOHabilitacoes3CicloArticulado.Lista_Notas).
    ''' </summary>
    Public Class DTOHabilitacoesNotasArtistico3Ciclo
    End Class

    ''' <summary>
    ''' The marks of the primary-school qualification (DTOHabilitacoes1Ciclo.Lista_Notas).
    ''' </summary>
    Public Class DTOHabilitacoes1CicloNotas
    End Class
End Namespace
