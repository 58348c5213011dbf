Namespace DALDTOs

    ''' <summary>
    ''' A ledger entry of the accounting (lançamento em conta POC): where it comes from (encargo, folha de cofre,
    ''' requisição, guia, ...), its account, debit and credit.
    ''' </summary>
    Public Class DTOLancamentoContaPOC

        ''' <summary>
        ''' Fields are public; Integer, Double, Boolean and Date fields cannot be Nothing, so an
        ''' unset key reads 0, an unset amount 0.0 and an unset date Date.MinValue.
        ''' </summary>
        Public _PKLancamentoConta As Integer
        ''' <summary>
        ''' Separate from _FKEncargo below; each is set from its own constructor argument, and
        ''' nothing here keeps the two in step.
        ''' </summary>
        Public _FKEncargoContab As Integer
        Public _DataLancamento As Date
        ''' <summary>
        ''' Takes an OrigemLancamento.NomeReduzido value, which the origin's ToString also returns,
        ''' so either can be assigned here.
        ''' </summary>
        Public _CodigoTipoLancamento As String
        Public _NumeroLancamento As Integer
        Public _DescricaoLancamento As String
        Public _ContaPOC As String
        ''' <summary>
        ''' Debit and credit are kept as two separate Double amounts rather than one signed value;
        ''' the type lets an entry carry both, and binary floating point can leave small rounding
        ''' differences in sums.
        ''' </summary>
        Public _ValorDebito As Double
        Public _ValorCredito As Double
        Public _IncongruenciaLancamento As String
        Public _AlteracaoManual As Boolean
        ''' <summary>
        ''' Like the pair above, _FKFolhaCofreContab and _FKFolhaCofre further down are distinct
        ''' fields filled independently.
        ''' </summary>
        Public _FKFolhaCofreContab As Integer
        Public _FKRequisicaoMaterial As Integer
        Public _FKRequisicaoPessoal As Integer
        Public _FKGuiaPessoal As Integer
        Public _FKGuiaMaterial As Integer
        Public _FKFolhaVencimento As Integer
        Public _AnulacaoDePK As Integer
        ''' <summary>
        ''' Text carried next to _ContaPOC; the class does not derive it from the account code, so
        ''' whoever fills one fills both.
        ''' </summary>
        Public _DescricaoContaPOC As String
        Public _FKOrcamentoReceitaValor As Integer
        Public _FKOrcamentoDespesaValor As Integer
        Public _FKRelacaoNecessidades As Integer
        Public _FKAmortizacoes As Integer
        Public _FKCargaHorVenc As Integer
        Public _FKRelacaoNecessidadesSASE As Integer
        Public _FKEncargo As Integer
        Public _FKReceitaNaoCobrada As Integer
        Public _FKFolhaCofre As Integer
        Public _FKBalancoSASE As Integer
        Public _FKSetor As Integer
        Public _FKFornecedor As Integer
        Public _FKClEconomica As Integer
        Public _FKFolio As Integer
        Public _DataRegisto As Date
        ''' <summary>
        ''' _FKUtilizador and _Utilizador are both stored as given; neither is looked up from the
        ''' other.
        ''' </summary>
        Public _FKUtilizador As Integer
        Public _Utilizador As String

        ''' <summary>
        ''' Leaves every field at its type default so callers can fill fields one by one after
        ''' construction.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Takes all 36 fields positionally, in declaration order, and copies each into the field
        ''' of the same name; most parameters are Integer, so swapping two keys still compiles, and
        ''' naming the arguments makes such a swap visible.
        ''' </summary>
        Public Sub New(pKLancamentoConta As Integer, fKEncargoContab As Integer, dataLancamento As Date, codigoTipoLancamento As String, numeroLancamento As Integer, descricaoLancamento As String, contaPOC As String, valorDebito As Double, valorCredito As Double, incongruenciaLancamento As String, alteracaoManual As Boolean, fKFolhaCofreContab As Integer, fKRequisicaoMaterial As Integer, fKRequisicaoPessoal As Integer, fKGuiaPessoal As Integer, fKGuiaMaterial As Integer, fKFolhaVencimento As Integer, anulacaoDePK As Integer, descricaoContaPOC As String, fKOrcamentoReceitaValor As Integer, fKOrcamentoDespesaValor As Integer, fKRelacaoNecessidades As Integer, fKAmortizacoes As Integer, fKCargaHorVenc As Integer, fKRelacaoNecessidadesSASE As Integer, fKEncargo As Integer, fKReceitaNaoCobrada As Integer, fKFolhaCofre As Integer, fKBalancoSASE As Integer, fKSetor As Integer, fKFornecedor As Integer, fKClEconomica As Integer, fKFolio As Integer, dataRegisto As Date, fKUtilizador As Integer, utilizador As String)
            _PKLancamentoConta = pKLancamentoConta
            _FKEncargoContab = fKEncargoContab
            _DataLancamento = dataLancamento
            _CodigoTipoLancamento = codigoTipoLancamento
            _NumeroLancamento = numeroLancamento
            _DescricaoLancamento = descricaoLancamento
            _ContaPOC = contaPOC
            _ValorDebito = valorDebito
            _ValorCredito = valorCredito
            _IncongruenciaLancamento = incongruenciaLancamento
            _AlteracaoManual = alteracaoManual
            _FKFolhaCofreContab = fKFolhaCofreContab
            _FKRequisicaoMaterial = fKRequisicaoMaterial
            _FKRequisicaoPessoal = fKRequisicaoPessoal
            _FKGuiaPessoal = fKGuiaPessoal
            _FKGuiaMaterial = fKGuiaMaterial
            _FKFolhaVencimento = fKFolhaVencimento
            _AnulacaoDePK = anulacaoDePK
            _DescricaoContaPOC = descricaoContaPOC
            _FKOrcamentoReceitaValor = fKOrcamentoReceitaValor
            _FKOrcamentoDespesaValor = fKOrcamentoDespesaValor
            _FKRelacaoNecessidades = fKRelacaoNecessidades
            _FKAmortizacoes = fKAmortizacoes
            _FKCargaHorVenc = fKCargaHorVenc
            _FKRelacaoNecessidadesSASE = fKRelacaoNecessidadesSASE
            _FKEncargo = fKEncargo
            _FKReceitaNaoCobrada = fKReceitaNaoCobrada
            _FKFolhaCofre = fKFolhaCofre
            _FKBalancoSASE = fKBalancoSASE
            _FKSetor = fKSetor
            _FKFornecedor = fKFornecedor
            _FKClEconomica = fKClEconomica
            _FKFolio = fKFolio
            _DataRegisto = dataRegisto
            _FKUtilizador = fKUtilizador
            _Utilizador = utilizador
        End Sub

    End Class

End Namespace
