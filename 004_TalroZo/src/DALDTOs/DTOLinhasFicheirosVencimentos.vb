Namespace DALDTOs
''' <summary>
''' One line of the CGA (public pension fund) file: the payslip and person, subscriber number, situation,
''' effective date and movement, days, and the pay, quota and employer contribution, in total and by
''' funding source (111, 242, 123), with the rates.
''' </summary>
Public Class DTOLinhaFicheiroCGA

    ''' <summary>
    ''' Every value of a CGA line is a settable auto-property that the constructor below fills in
    ''' declaration order; nothing in the class validates the values or links one to another.
    ''' </summary>
    Public Property PK_FicheiroCGAValor As Integer
    Public Property Fonte_Financiamento As String
    Public Property FK_Vencimento As Integer
    Public Property FK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Beneficiario As String
    Public Property Numero_CGA As String
    Public Property FK_CodigoSituacao As Integer
    Public Property Codigo_Situacao As String
    Public Property Designacao_Situacao As String
    ''' <summary>
    ''' The effective date is kept as text, exactly as the caller formats it; the class never parses
    ''' or compares it.
    ''' </summary>
    Public Property Data_Efeito As String
    Public Property Codigo_Movimento As Integer
    ''' <summary>
    ''' Days are Double, so fractional counts are kept; _NumeroDiasAnterior is a second count
    ''' supplied separately and is not derived from this one.
    ''' </summary>
    Public Property Numero_Dias As Double
    Public Property _NumeroDiasAnterior As Double
    Public Property Horario_Parcial As Double
    Public Property Categoria_Profissional As String
    ''' <summary>
    ''' The 111 and 242 amounts have plain properties, while the 123 amounts are the
    ''' underscore-prefixed fields at the end; all three sets come straight from constructor
    ''' arguments.
    ''' </summary>
    Public Property Remuneracao_111 As Double
    Public Property Quota_111 As Double
    Public Property Contribuicao_111 As Double
    Public Property Remuneracao_242 As Double
    Public Property Quota_242 As Double
    Public Property Contribuicao_242 As Double
    ''' <summary>
    ''' The Final values are stored as passed and the class never adds up the per-source amounts, so
    ''' a caller that edits one of them must keep the Final value in step itself.
    ''' </summary>
    Public Property Remuneracao_Final As Double
    Public Property Quota_Final As Double
    Public Property Contribuicao_Final As Double
    Public Property Taxa_Beneficiario As Double
    Public Property Taxa_Entidade As Double
    ''' <summary>
    ''' Registo_Manual and _LinhaAcerto are plain flags set by the constructor; nothing in this
    ''' class acts on them.
    ''' </summary>
    Public Property Registo_Manual As Boolean
    Public Property _LinhaAcerto As Boolean
    Public Property _Remuneracao123 As Double
    Public Property _Quota123 As Double
    Public Property _Contribuicao123 As Double

    ''' <summary>
    ''' A read-only view of FK_Pessoal with no storage of its own, so it always returns the current
    ''' FK_Pessoal.
    ''' </summary>
    Public ReadOnly Property PKPessoal As Integer
        Get
            Return FK_Pessoal
        End Get
    End Property

    ''' <summary>
    ''' Arguments are positional and many share the type Double, so passing Quota111 where
    ''' Contribuicao111 belongs compiles and silently swaps the two values; keep the order in step
    ''' with the property list.
    ''' </summary>
    Public Sub New(ByVal PKFicheiroCGAValor As Integer, ByVal FonteFinanciamento As String, ByVal FKVencimento As Integer, ByVal FKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeBeneficiario As String, ByVal NumeroCGA As String, ByVal FKCodigoSituacao As Integer, ByVal CodigoSituacao As String, ByVal DesignacaoSituacao As String, ByVal DataEfeito As String, ByVal CodigoMovimento As Integer, ByVal NumeroDias As Double, ByVal NumeroDiasAnterior As Double, ByVal HorarioParcial As Double, ByVal CategoriaProfissional As String, ByVal Remuneracao111 As Double, ByVal Quota111 As Double, ByVal Contribuicao111 As Double, ByVal Remuneracao242 As Double, ByVal Quota242 As Double, ByVal Contribuicao242 As Double, ByVal RemuneracaoFinal As Double, ByVal QuotaFinal As Double, ByVal ContribuicaoFinal As Double, ByVal TaxaBeneficiario As Double, ByVal TaxaEntidade As Double, ByVal RegistoManual As Boolean, ByVal LinhaAcerto As Boolean, ByVal Remuneracao123 As Double, ByVal Quota123 As Double, ByVal Contribuicao123 As Double)
        Me.PK_FicheiroCGAValor = PKFicheiroCGAValor
        Me.Fonte_Financiamento = FonteFinanciamento
        Me.FK_Vencimento = FKVencimento
        Me.FK_Pessoal = FKPessoal
        Me.Numero_Processo = NumeroProcesso
        Me.Nome_Beneficiario = NomeBeneficiario
        Me.Numero_CGA = NumeroCGA
        Me.FK_CodigoSituacao = FKCodigoSituacao
        Me.Codigo_Situacao = CodigoSituacao
        Me.Designacao_Situacao = DesignacaoSituacao
        Me.Data_Efeito = DataEfeito
        Me.Codigo_Movimento = CodigoMovimento
        Me.Numero_Dias = NumeroDias
        Me._NumeroDiasAnterior = NumeroDiasAnterior
        Me.Horario_Parcial = HorarioParcial
        Me.Categoria_Profissional = CategoriaProfissional
        Me.Remuneracao_111 = Remuneracao111
        Me.Quota_111 = Quota111
        Me.Contribuicao_111 = Contribuicao111
        Me.Remuneracao_242 = Remuneracao242
        Me.Quota_242 = Quota242
        Me.Contribuicao_242 = Contribuicao242
        Me.Remuneracao_Final = RemuneracaoFinal
        Me.Quota_Final = QuotaFinal
        Me.Contribuicao_Final = ContribuicaoFinal
        Me.Taxa_Beneficiario = TaxaBeneficiario
        Me.Taxa_Entidade = TaxaEntidade
        Me.Registo_Manual = RegistoManual
        Me._LinhaAcerto = LinhaAcerto
        Me._Remuneracao123 = Remuneracao123
        Me._Quota123 = Quota123
        Me._Contribuicao123 = Contribuicao123
    End Sub

End Class

''' <summary>
''' One line of the ADSE (civil servants' health scheme) file: the payslip and person, beneficiary numbers,
''' dates, the movement, and the pay, deduction, employer contribution and refund, in total and by
''' funding source (111, 123, 242).
''' </summary>
Public Class DTOLinhaFicheiroADSE

    ''' <summary>
    ''' This follows the same pattern as the CGA line: auto-properties filled positionally by the
    ''' constructor, with a 111, 123 and 242 amount plus a Final for each of pay, deduction,
    ''' contribution and refund.
    ''' </summary>
    Public Property PK_LinhaFicheiroADSE As Integer
    Public Property FK_FicheiroADSE As Integer
    Public Property FK_Vencimento As Integer
    Public Property FK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Beneficiario As String
    ''' <summary>
    ''' The tax number is held as an Integer, so it cannot keep leading zeros; the NUB and the two
    ''' underscore-prefixed numbers are text kept as given.
    ''' </summary>
    Public Property NIF_Beneficiario As Integer
    Public Property NUB_Beneficiario As String
    Public Property _NumBeneficiarioTemporario As String
    Public Property _NumBeneficiarioSO As String
    ''' <summary>
    ''' The due, report and payment dates and the movement's start and end are all text; the class
    ''' neither parses them nor checks their order.
    ''' </summary>
    Public Property Data_Vencimento As String
    Public Property AnoMes_Reporte As String
    Public Property Data_Pagamento As String
    Public Property Tipo_Movimento As Integer
    Public Property Data_InicioMovimento As String
    Public Property Data_FimMovimento As String
    Public Property Fonte_Financiamento As String
    Public Property Remun111_Valor As Double
    Public Property Remun123_Valor As Double
    Public Property Remun242_Valor As Double
    ''' <summary>
    ''' The Final values are stored as given and never recomputed from the 111, 123 and 242 values,
    ''' so editing a per-source amount leaves the total unchanged.
    ''' </summary>
    Public Property Remuneracao_Final As Double
    Public Property Desconto111_Valor As Double
    Public Property Desconto123_Valor As Double
    Public Property Desconto242_Valor As Double
    Public Property Desconto_Final As Double
    Public Property Contrib111_Valor As Double
    Public Property Contrib123_Valor As Double
    Public Property Contrib242_Valor As Double
    Public Property Contribuicao_Final As Double
    Public Property Fator_Comparticipacao As Double
    Public Property Percentagem_Reembolso As Double
    Public Property Registo_Manual As Boolean
    Public Property Reemb111_Valor As Double
    Public Property Reemb123_Valor As Double
    Public Property Reemb242_Valor As Double
    Public Property Reembolso_Final As Double
    Public Property _LinhaAcerto As Boolean

    ''' <summary>
    ''' A read-only view of FK_Pessoal, so it changes whenever FK_Pessoal is set.
    ''' </summary>
    Public ReadOnly Property PKPessoal As Integer
        Get
            Return FK_Pessoal
        End Get
    End Property

    ''' <summary>
    ''' Arguments are positional, with long runs of Double, so swapping two neighbours such as
    ''' Desconto123Valor and Desconto242Valor still compiles and moves the amounts to the wrong
    ''' funding source.
    ''' </summary>
    Public Sub New(ByVal PKLinhaFicheiroADSE As Integer, ByVal FKFicheiroADSE As Integer, ByVal FKVencimento As Integer, ByVal FKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeBeneficiario As String, ByVal NIFBeneficiario As Integer, ByVal NUBBeneficiario As String, ByVal NumBeneficiarioTemporario As String, ByVal NumBeneficiarioSO As String, ByVal DataVencimento As String, ByVal AnoMesReporte As String, ByVal DataPagamento As String, ByVal TipoMovimento As Integer, ByVal DataInicioMovimento As String, ByVal DataFimMovimento As String, ByVal FonteFinanciamento As String, ByVal Remun111Valor As Double, ByVal Remun123Valor As Double, ByVal Remun242Valor As Double, ByVal RemuneracaoFinal As Double, ByVal Desconto111Valor As Double, ByVal Desconto123Valor As Double, ByVal Desconto242Valor As Double, ByVal DescontoFinal As Double, ByVal Contrib111Valor As Double, ByVal Contrib123Valor As Double, ByVal Contrib242Valor As Double, ByVal ContribuicaoFinal As Double, ByVal FatorComparticipacao As Double, ByVal PercentagemReembolso As Double, ByVal RegistoManual As Boolean, ByVal Reemb111Valor As Double, ByVal Reemb123Valor As Double, ByVal Reemb242Valor As Double, ByVal ReembolsoFinal As Double, ByVal LinhaAcerto As Boolean)
        Me.PK_LinhaFicheiroADSE = PKLinhaFicheiroADSE
        Me.FK_FicheiroADSE = FKFicheiroADSE
        Me.FK_Vencimento = FKVencimento
        Me.FK_Pessoal = FKPessoal
        Me.Numero_Processo = NumeroProcesso
        Me.Nome_Beneficiario = NomeBeneficiario
        Me.NIF_Beneficiario = NIFBeneficiario
        Me.NUB_Beneficiario = NUBBeneficiario
        Me._NumBeneficiarioTemporario = NumBeneficiarioTemporario
        Me._NumBeneficiarioSO = NumBeneficiarioSO
        Me.Data_Vencimento = DataVencimento
        Me.AnoMes_Reporte = AnoMesReporte
        Me.Data_Pagamento = DataPagamento
        Me.Tipo_Movimento = TipoMovimento
        Me.Data_InicioMovimento = DataInicioMovimento
        Me.Data_FimMovimento = DataFimMovimento
        Me.Fonte_Financiamento = FonteFinanciamento
        Me.Remun111_Valor = Remun111Valor
        Me.Remun123_Valor = Remun123Valor
        Me.Remun242_Valor = Remun242Valor
        Me.Remuneracao_Final = RemuneracaoFinal
        Me.Desconto111_Valor = Desconto111Valor
        Me.Desconto123_Valor = Desconto123Valor
        Me.Desconto242_Valor = Desconto242Valor
        Me.Desconto_Final = DescontoFinal
        Me.Contrib111_Valor = Contrib111Valor
        Me.Contrib123_Valor = Contrib123Valor
        Me.Contrib242_Valor = Contrib242Valor
        Me.Contribuicao_Final = ContribuicaoFinal
        Me.Fator_Comparticipacao = FatorComparticipacao
        Me.Percentagem_Reembolso = PercentagemReembolso
        Me.Registo_Manual = RegistoManual
        Me.Reemb111_Valor = Reemb111Valor
        Me.Reemb123_Valor = Reemb123Valor
        Me.Reemb242_Valor = Reemb242Valor
        Me.Reembolso_Final = ReembolsoFinal
        Me._LinhaAcerto = LinhaAcerto
    End Sub

End Class

''' <summary>
''' One transfer of a bank file: the person, their account, the funding sources, what they receive (in
''' total and by source), and the amount and deductions the SEPA lines carry.
''' </summary>
Public Class DTOLinhaFicheiroBanco

    ''' <summary>
    ''' Unlike the CGA and ADSE lines, this class declares no constructor, so a new instance starts
    ''' with every number at 0 and every string as Nothing until each property is set.
    ''' </summary>
    Public Property PK_LinhaFicheiro As Integer
    Public Property FK_FicheiroBanco As Integer
    Public Property FK_Vencimento As Integer
    Public Property FK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Funcionario As String
    ''' <summary>
    ''' The NIB and the underscore-prefixed IBAN and BIC are separate text fields; none is derived
    ''' from another.
    ''' </summary>
    Public Property NIB_Funcionario As String
    Public Property _IBANFuncionario As String
    Public Property _BICSWIFTFuncionario As String
    Public Property Fonte_Financiamento As String
    ''' <summary>
    ''' Valor_Receber is stored as set and is never summed from the 111, 123 and 242 values;
    ''' _ValorReceberAtual and _ValorDescontos are further independent amounts.
    ''' </summary>
    Public Property Valor_Receber As Double
    Public Property Valor_111Receber As Double
    Public Property Valor_123Receber As Double
    Public Property Valor_242Receber As Double
    Public Property _ValorReceberAtual As Double
    Public Property _ValorDescontos As Double

    ''' <summary>
    ''' Processo and _NumeroProcesso both return Numero_Processo and have no setter, so both follow
    ''' any change to Numero_Processo.
    ''' </summary>
    Public ReadOnly Property Processo As Integer
        Get
            Return Numero_Processo
        End Get
    End Property
    ''' <summary>
    ''' _FKPessoal and _NomeFuncionario are likewise read-only views of FK_Pessoal and
    ''' Nome_Funcionario.
    ''' </summary>
    Public ReadOnly Property _FKPessoal As Integer
        Get
            Return FK_Pessoal
        End Get
    End Property
    Public ReadOnly Property _NumeroProcesso As Integer
        Get
            Return Numero_Processo
        End Get
    End Property
    Public ReadOnly Property _NomeFuncionario As String
        Get
            Return Nome_Funcionario
        End Get
    End Property

End Class

End Namespace
