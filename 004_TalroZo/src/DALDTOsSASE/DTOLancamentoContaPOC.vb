' Carries one accounting entry for a POC account (date, type code, number, description, debit and
' credit amounts) together with integer keys that link it to the record that produced it. It also
' converts to and from the DTOLancamentoContaPOC in ContabilidadeDAL.DALDTOs. Both constructors
' pass their values through SetDados, so all 26 properties are assigned in one place however the
' object is built. ToContabilidadeLancamentoPOC goes the other way and builds a new
' ContabilidadeDAL object from the current property values. The conversion and the DTO-taking
' constructor are Friend, so only code in the same assembly can move between the two types.
Imports ContabilidadeDAL.DALDTOs
Namespace DALDTOsSASE
    ''' <summary>
    ''' Inside DALDTOsSASE the bare name resolves to this class, which is why every reference to the
    ''' ContabilidadeDAL counterpart below is written with its full namespace.
    ''' </summary>
    Public Class DTOLancamentoContaPOC

        ''' <summary>
        ''' Member names carry the same leading underscore as the members the Friend constructor
        ''' reads from the ContabilidadeDAL DTO, so the two sides can be matched by name.
        ''' </summary>
        Public Property _PKLancamentoConta As Integer
        Public Property _FKEncargo As Integer
        Public Property _DataLancamento As Date
        Public Property _CodigoTipoLancamento As String
        Public Property _NumeroLancamento As Integer
        Public Property _DescricaoLancamento As String
        Public Property _ContaPOC As String
        ''' <summary>
        ''' Debit and credit are separate Double values, and nothing in this class checks, rounds or
        ''' balances them.
        ''' </summary>
        Public Property _ValorDebito As Double
        Public Property _ValorCredito As Double
        Public Property _IncongruenciaLancamento As String
        Public Property _AlteracaoManual As Boolean
        Public Property _FKFolhaCofre As Integer
        Public Property _FKRequisicaoMaterial As Integer
        Public Property _FKRequisicaoPessoal As Integer
        Public Property _FKGuiaPessoal As Integer
        Public Property _FKGuiaMaterial As Integer
        Public Property _FKFolhaVencimento As Integer
        Public Property _AnulacaoDePK As Integer
        Public Property _DescricaoContaPOC As String
        Public Property _FKOrcamentoReceitaValor As Integer
        Public Property _FKOrcamentoDespesaValor As Integer
        Public Property _FKRelacaoNecessidades As Integer
        Public Property _FKAmortizacoes As Integer
        Public Property _FKCargaHorVenc As Integer
        Public Property _FKReceitaNaoCobrada As Integer
        Public Property _FkBalanco As Integer

        ''' <summary>
        ''' Takes the 26 values in declaration order and only forwards them to SetDados. Adding a
        ''' property therefore means extending this signature, SetDados and both conversion paths
        ''' together.
        ''' </summary>
        Public Sub New(PKLancamentoConta As Integer, FKEncargo As Integer, DataLancamento As Date, CodigoTipoLancamento As String, NumeroLancamento As Integer, DescricaoLancamento As String, ContaPOC As String, ValorDebito As Double,
                     ValorCredito As Double, IncongruenciaLancamento As String, AlteracaoManual As Boolean, FKFolhaCofre As Integer, FKRequisicaoMaterial As Integer, FKRequisicaoPessoal As Integer, FKGuiaPessoal As Integer,
                     FKGuiaMaterial As Integer, FKFolhaVencimento As Integer, AnulacaoDePK As Integer, DescricaoContasPOC As String, FKOrcamentoReceitaValor As Integer, FKOrcamentoDespesaValor As Integer,
                       FKRelacaoNecessidades As Integer, FKAmortizacoes As Integer, FKCargaHorVenc As Integer, FKReceitaNaoCobrada As Integer, FkBalancoValor As Integer)

            SetDados(PKLancamentoConta, FKEncargo, DataLancamento, CodigoTipoLancamento, NumeroLancamento, DescricaoLancamento, ContaPOC, ValorDebito, ValorCredito, IncongruenciaLancamento, AlteracaoManual, FKFolhaCofre, FKRequisicaoMaterial, FKRequisicaoPessoal, FKGuiaPessoal,
                     FKGuiaMaterial, FKFolhaVencimento, AnulacaoDePK, DescricaoContasPOC, FKOrcamentoReceitaValor, FKOrcamentoDespesaValor,
                      FKRelacaoNecessidades, FKAmortizacoes, FKCargaHorVenc, FKReceitaNaoCobrada, FkBalancoValor)
        End Sub
        ''' <summary>
        ''' Builds a new ContabilidadeDAL object from this instance's current values using 36
        ''' positional arguments. Zero is passed in the 2nd, 12th and 22nd positions, while
        ''' _FKRelacaoNecessidades, _FKEncargo, _FKReceitaNaoCobrada, _FKFolhaCofre and _FkBalanco
        ''' come later, after _FKCargaHorVenc. The order differs from this class's own constructor,
        ''' so it must be matched against the target constructor whenever either side changes.
        ''' </summary>
        Friend Function ToContabilidadeLancamentoPOC() As ContabilidadeDAL.DALDTOs.DTOLancamentoContaPOC
            ' The trailing arguments are four zeros, Date.Now, one more zero and an empty string.
            ' Each call stamps the time at which that conversion runs, not a value held by this
            ' object.
            Return New ContabilidadeDAL.DALDTOs.DTOLancamentoContaPOC(_PKLancamentoConta, 0, _DataLancamento, _CodigoTipoLancamento, _NumeroLancamento, _DescricaoLancamento, _ContaPOC, _ValorDebito,
                                             _ValorCredito, _IncongruenciaLancamento, _AlteracaoManual, 0, _FKRequisicaoMaterial, _FKRequisicaoPessoal, _FKGuiaPessoal,
                                             _FKGuiaMaterial, _FKFolhaVencimento, _AnulacaoDePK, _DescricaoContaPOC, _FKOrcamentoReceitaValor, _FKOrcamentoDespesaValor,
                                             0, _FKAmortizacoes, _FKCargaHorVenc, _FKRelacaoNecessidades, _FKEncargo, _FKReceitaNaoCobrada, _FKFolhaCofre, _FkBalanco, 0, 0, 0, 0, Date.Now, 0, "")
        End Function

        ''' <summary>
        ''' Copies a ContabilidadeDAL object by reading its members directly. The
        ''' relacao-necessidades and balanco keys come from its SASE-suffixed members
        ''' _FKRelacaoNecessidadesSASE and _FKBalancoSASE. Passing Nothing throws a
        ''' NullReferenceException on the first member access, before anything is assigned.
        ''' </summary>
        Friend Sub New(Dto As ContabilidadeDAL.DALDTOs.DTOLancamentoContaPOC)
            SetDados(Dto._PKLancamentoConta, Dto._FKEncargo, Dto._DataLancamento, Dto._CodigoTipoLancamento, Dto._NumeroLancamento, Dto._DescricaoLancamento, Dto._ContaPOC, Dto._ValorDebito,
                     Dto._ValorCredito, Dto._IncongruenciaLancamento, Dto._AlteracaoManual, Dto._FKFolhaCofre, Dto._FKRequisicaoMaterial, Dto._FKRequisicaoPessoal, Dto._FKGuiaPessoal,
                     Dto._FKGuiaMaterial, Dto._FKFolhaVencimento, Dto._AnulacaoDePK, Dto._DescricaoContaPOC, Dto._FKOrcamentoReceitaValor, Dto._FKOrcamentoDespesaValor,
                       Dto._FKRelacaoNecessidadesSASE, Dto._FKAmortizacoes, Dto._FKCargaHorVenc, Dto._FKReceitaNaoCobrada, Dto._FKBalancoSASE)
        End Sub

        ''' <summary>
        ''' This is the only place where properties are assigned. Arguments are positional and many
        ''' neighbouring ones are Integer keys, so a swapped pair compiles without warning and
        ''' silently crosses the links.
        ''' </summary>
        Private Sub SetDados(PKLancamentoConta As Integer, FKEncargo As Integer, DataLancamento As Date, CodigoTipoLancamento As String, NumeroLancamento As Integer, DescricaoLancamento As String, ContaPOC As String, ValorDebito As Double,
                     ValorCredito As Double, IncongruenciaLancamento As String, AlteracaoManual As Boolean, FKFolhaCofre As Integer, FKRequisicaoMaterial As Integer, FKRequisicaoPessoal As Integer, FKGuiaPessoal As Integer,
                     FKGuiaMaterial As Integer, FKFolhaVencimento As Integer, AnulacaoDePK As Integer, DescricaoContasPOC As String, FKOrcamentoReceitaValor As Integer, FKOrcamentoDespesaValor As Integer,
                       FKRelacaoNecessidades As Integer, FKAmortizacoes As Integer, FKCargaHorVenc As Integer, FKReceitaNaoCobrada As Integer, FkBalanco As Integer)
            _PKLancamentoConta = PKLancamentoConta
            _FKEncargo = FKEncargo
            _DataLancamento = DataLancamento
            _CodigoTipoLancamento = CodigoTipoLancamento
            _NumeroLancamento = NumeroLancamento
            _DescricaoLancamento = DescricaoLancamento
            _ContaPOC = ContaPOC
            _ValorDebito = ValorDebito
            _ValorCredito = ValorCredito
            _IncongruenciaLancamento = IncongruenciaLancamento
            _AlteracaoManual = AlteracaoManual
            _FKFolhaCofre = FKFolhaCofre
            _FKRequisicaoMaterial = FKRequisicaoMaterial
            _FKRequisicaoPessoal = FKRequisicaoPessoal
            _FKGuiaPessoal = FKGuiaPessoal
            _FKGuiaMaterial = FKGuiaMaterial
            _FKFolhaVencimento = FKFolhaVencimento
            _AnulacaoDePK = AnulacaoDePK
            ' The parameter is spelled DescricaoContasPOC while the property is
            ' _DescricaoContaPOC; this line joins the two spellings.
            _DescricaoContaPOC = DescricaoContasPOC
            _FKOrcamentoReceitaValor = FKOrcamentoReceitaValor
            _FKOrcamentoDespesaValor = FKOrcamentoDespesaValor
            _FKRelacaoNecessidades = FKRelacaoNecessidades
            _FKAmortizacoes = FKAmortizacoes
            _FKCargaHorVenc = FKCargaHorVenc
            _FKReceitaNaoCobrada = FKReceitaNaoCobrada
            ' The value arriving here is called FkBalancoValor in the public constructor and comes
            ' from _FKBalancoSASE in the Friend one.
            _FkBalanco = FkBalanco
        End Sub

    End Class
End Namespace
