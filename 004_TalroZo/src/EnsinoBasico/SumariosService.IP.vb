Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' A class without a summary configuration, or one that does not validate external IPs,
        ''' accepts any IP. Otherwise the IP must be within the school's configured range (as the
        ''' professional subsystem checks it).
        ''' </summary>
        Public Shared Function VerificaSeIPValido(pkTurma As Integer, ip As String, fkEscola As Integer) As ValidationResult
            Dim dadosExtraServ As New DadosExtraTurmaService
            If Not dadosExtraServ.Exists(pkTurma, IDadosExtraTurmaService.Key.SUMARIOS) Then Return ValidationResult.ValidResult
            Dim config As InovarDal.DataStructRegular.ConfigTurmaSumario = dadosExtraServ.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(pkTurma)
            If Not config.ValidaIpsExternos Then Return ValidationResult.ValidResult
            If Not New GLOBAL_.GamaIPService().VerificaIPDentroDaGamaPrevista(fkEscola, ip) Then Return ValidationResult.NotValidResult("O IP não é válido para a alteração de sumários.")
            Return ValidationResult.ValidResult
        End Function

    End Class
End Namespace
