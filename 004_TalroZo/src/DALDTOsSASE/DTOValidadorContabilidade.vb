' Bundles one accounting validation result: an error type, a description and a Tem_Erro flag. It
' also holds detail lists of folha de cofre, reconciliation movement, Mapa7A balance and
' compromissos rows, plus an ErroGeral map from text keys to amounts.
Namespace DALDTOsSASE
Public Class DTOValidadorContabilidade

    Property Tipo_Erro As TipoErroValidacaoContabilidade
    Property Descricao_Erro As String
    Property Tem_Erro As Boolean
    Property Lista_FolhaCofre As List(Of DTOValidadorFolhaCofre)
    Property Lista_Reconciliacao As List(Of DTOReconciliacaoBancariaMovimento)
    Property Lista_SaldoMapa7A As List(Of DTOValidadorSaldosMapa7A)
    Property Lista_Compromissos As List(Of DTOValidadorCompromissos)
    Property ErroGeral As Dictionary(Of String, Double)

    Public Sub New(ByVal TipoErro As TipoErroValidacaoContabilidade, ByVal DescricaoErro As String, ByVal TemErro As Boolean, ByVal ListaFolhaCofre As List(Of DTOValidadorFolhaCofre),
                   ByVal ListaReconciliacao As List(Of DTOReconciliacaoBancariaMovimento), ByVal ListaSaldoMapa7A As List(Of DTOValidadorSaldosMapa7A), ByVal ListaCompromissos As List(Of DTOValidadorCompromissos), ByVal errogeral As Dictionary(Of String, Double))

        Me.Tipo_Erro = TipoErro
        Me.Descricao_Erro = DescricaoErro
        Me.Tem_Erro = TemErro
        ' The caller's list and dictionary references are stored as given, so later changes by the
        ' caller show here, and Nothing arguments stay Nothing.
        Me.Lista_FolhaCofre = ListaFolhaCofre
        Me.Lista_Reconciliacao = ListaReconciliacao
        Me.Lista_SaldoMapa7A = ListaSaldoMapa7A
        Me.Lista_Compromissos = ListaCompromissos
        Me.ErroGeral = errogeral

    End Sub
End Class
End Namespace
