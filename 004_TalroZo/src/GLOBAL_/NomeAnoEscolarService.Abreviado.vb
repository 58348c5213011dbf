Imports InovarDal.DALIDENT

Namespace GLOBAL_
    Partial Public Module NomeAnoEscolarService

        ''' <summary>
        ''' The short name of the year with this key: its designation ("7"), else its short name for
        ''' classes; an unknown key gives "".
        ''' </summary>
        Public Function GetNomeAnoAbreviado(idAno As Integer) As String
            If idAno <= 0 Then Return ""
            Dim nomeAno As New NomeAnoEscolar(idAno)
            If nomeAno.IsNew Then Return ""
            If Not String.IsNullOrWhiteSpace(nomeAno.Designacao) Then Return nomeAno.Designacao.Trim()
            Return If(nomeAno.NomeAbreviadoParaTurma, "")
        End Function

    End Module
End Namespace
