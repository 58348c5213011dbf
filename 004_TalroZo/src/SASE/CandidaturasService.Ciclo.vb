Imports InovarDal

Namespace SASE
    Partial Public Class CandidaturasService

        ''' <summary>
        ''' Whether the school year opens its cycle: it has the lowest OrdemNoNivel of the years of its
        ''' level (NomeAnoEscolar.Fk_NivelEnsino). False for an unknown year.
        ''' </summary>
        Private Function CheckAnoInicialCicloEnsino(IDAno As Integer) As Boolean
            Dim ano As New DALIDENT.NomeAnoEscolar(IDAno)
            If ano.IsNew Then Return False
            Dim anosDoNivel = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, ano.Fk_NivelEnsino).Load()
            Return ano.OrdemNoNivel = anosDoNivel.Min(Function(x) x.OrdemNoNivel)
        End Function

    End Class
End Namespace
