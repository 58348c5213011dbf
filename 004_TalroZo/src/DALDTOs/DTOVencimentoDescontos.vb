Namespace DALDTOs
''' <summary>
''' One ADSE deduction line of a payslip: the month it refers to, the kind of movement, and the pay,
''' deduction and employer amounts.
''' </summary>
Public Class DTOVencimentoDescontoADSE

    ''' <summary>
    ''' All eleven properties are read-write. The only constructor takes every one of them, so an
    ''' ADSE row cannot be built empty and filled in later.
    ''' </summary>
    Public Property PK_VencimentoDescontoADSE As Integer
    Public Property FK_Vencimento As Integer
    Public Property ADSE_Facultativa As Boolean
    Public Property Tipo_Movimento As Integer
    Public Property Ano_Desconto As Integer
    Public Property Mes_Desconto As Integer
    ''' <summary>
    ''' Nome_Mes is passed in separately and is not derived from Mes_Desconto, so the two agree only
    ''' if the caller supplies matching values.
    ''' </summary>
    Public Property Nome_Mes As String
    ''' <summary>
    ''' Valor_Remuneracao and Remuneracao_Entidade are two separate pay figures, and Valor_Desconto
    ''' and Valor_Entidade are two separate amounts. None is computed from another here, so each
    ''' must be supplied.
    ''' </summary>
    Public Property Valor_Remuneracao As Double
    Public Property Valor_Desconto As Double
    Public Property Valor_Entidade As Double
    Public Property Remuneracao_Entidade As Double

    ''' <summary>
    ''' Copies the eleven arguments into their properties in declaration order. The last four are
    ''' adjacent Doubles, so a swapped positional argument compiles and lands in the wrong field.
    ''' </summary>
    Public Sub New(ByVal PKVencimentoDescontoADSE As Integer, ByVal FKVencimento As Integer, ByVal ADSEFacultativa As Boolean, ByVal TipoMovimento As Integer, ByVal AnoDesconto As Integer, ByVal MesDesconto As Integer, ByVal NomeMes As String, ByVal ValorRemuneracao As Double, ByVal ValorDesconto As Double, ByVal ValorEntidade As Double, ByVal RemuneracaoEntidade As Double)
        Me.PK_VencimentoDescontoADSE = PKVencimentoDescontoADSE
        Me.FK_Vencimento = FKVencimento
        Me.ADSE_Facultativa = ADSEFacultativa
        Me.Tipo_Movimento = TipoMovimento
        Me.Ano_Desconto = AnoDesconto
        Me.Mes_Desconto = MesDesconto
        Me.Nome_Mes = NomeMes
        Me.Valor_Remuneracao = ValorRemuneracao
        Me.Valor_Desconto = ValorDesconto
        Me.Valor_Entidade = ValorEntidade
        Me.Remuneracao_Entidade = RemuneracaoEntidade
    End Sub

End Class

''' <summary>
''' One CGA (public pension fund) deduction line of a payslip: the situation and movement codes, days,
''' category, timetable and level, the pay, deduction and employer amounts, and the instalment.
''' </summary>
Public Class DTOVencimentoDescontoCGA

    ''' <summary>
    ''' Like the ADSE row, a CGA row can only be built through its 19-argument constructor, since no
    ''' parameterless one is declared.
    ''' </summary>
    Public Property PK_VencimentoDescontoCGA As Integer
    Public Property FK_Vencimento As Integer
    ''' <summary>
    ''' Numero_CGA is a String, so any leading zeros or separators it has are kept exactly as given.
    ''' </summary>
    Public Property Numero_CGA As String
    ''' <summary>
    ''' The situation is held twice: as the key FK_CodigoSituacao and as the text Codigo_Situacao.
    ''' Both come in through the constructor, and nothing here keeps them in step.
    ''' </summary>
    Public Property FK_CodigoSituacao As Integer
    Public Property Codigo_Situacao As String
    Public Property Codigo_Movimento As Integer
    Public Property Numero_Dias As Double
    Public Property Categoria_Profissional As String
    ''' <summary>
    ''' Horario_Parcial and Horario_Completo are stored side by side as two independent Doubles, and
    ''' the class does not relate one to the other.
    ''' </summary>
    Public Property Horario_Parcial As Double
    Public Property Horario_Completo As Double
    Public Property Nivel_Vencimento As Double
    Public Property Valor_Remuneracao As Double
    Public Property Valor_Desconto As Double
    Public Property Valor_Entidade As Double
    ''' <summary>
    ''' Data_Efeito is a String, not a Date, so no parsing or range check happens on the way in, and
    ''' its format is whatever the caller supplied.
    ''' </summary>
    Public Property Data_Efeito As String
    ''' <summary>
    ''' Numero_Prestacao and Total_Prestacoes are stored independently, and the class does not
    ''' require the number to lie between 1 and the total; a pair such as 3 of 2 is held as given.
    ''' </summary>
    Public Property Numero_Prestacao As Integer
    Public Property Total_Prestacoes As Integer
    Public Property Registo_Manual As Boolean
    Public Property Codigo_Registo As String

    ''' <summary>
    ''' Copies all 19 arguments in declaration order. HorarioParcial through ValorEntidade are six
    ''' Doubles in a row, where a transposed positional argument still compiles.
    ''' </summary>
    Public Sub New(ByVal PKVencimentoDescontoCGA As Integer, ByVal FKVencimento As Integer, ByVal NumeroCGA As String, ByVal FKCodigoSituacao As Integer, ByVal CodigoSituacao As String, ByVal CodigoMovimento As Integer, ByVal NumeroDias As Double, ByVal CategoriaProfissional As String, ByVal HorarioParcial As Double, ByVal HorarioCompleto As Double, ByVal NivelVencimento As Double, ByVal ValorRemuneracao As Double, ByVal ValorDesconto As Double, ByVal ValorEntidade As Double, ByVal DataEfeito As String, ByVal NumeroPrestacao As Integer, ByVal TotalPrestacoes As Integer, ByVal RegistoManual As Boolean, ByVal CodigoRegisto As String)
        Me.PK_VencimentoDescontoCGA = PKVencimentoDescontoCGA
        Me.FK_Vencimento = FKVencimento
        Me.Numero_CGA = NumeroCGA
        Me.FK_CodigoSituacao = FKCodigoSituacao
        Me.Codigo_Situacao = CodigoSituacao
        Me.Codigo_Movimento = CodigoMovimento
        Me.Numero_Dias = NumeroDias
        Me.Categoria_Profissional = CategoriaProfissional
        Me.Horario_Parcial = HorarioParcial
        Me.Horario_Completo = HorarioCompleto
        Me.Nivel_Vencimento = NivelVencimento
        Me.Valor_Remuneracao = ValorRemuneracao
        Me.Valor_Desconto = ValorDesconto
        Me.Valor_Entidade = ValorEntidade
        Me.Data_Efeito = DataEfeito
        Me.Numero_Prestacao = NumeroPrestacao
        Me.Total_Prestacoes = TotalPrestacoes
        Me.Registo_Manual = RegistoManual
        Me.Codigo_Registo = CodigoRegisto
    End Sub

End Class

''' <summary>
''' The IRS withholding of a payslip, split by the income it falls on (the year's pay, pensions, earlier
''' years, termination, holiday and Christmas subsidies, overtime, categories A23/A68), each with the
''' taxable amount, rate and withholding, and the formula text of each rate.
''' </summary>
Public Class DTOVencimentoDescontoIRS

    ''' <summary>
    ''' Each income kind is held as a taxable amount, a rate and a withholding, with no arithmetic
    ''' between them here. The class only keeps values the caller has already worked out.
    ''' </summary>
    Public Property PK_VencimentoDescontoIRS As Integer
    Public Property FK_Vencimento As Integer
    Public Property Tributavel_Ano As Double
    Public Property Taxa_Ano As Double
    Public Property Desconto_Ano As Double
    Public Property Tributavel_Pensoes As Double
    Public Property Taxa_Pensoes As Double
    Public Property Desconto_Pensoes As Double
    Public Property Tributavel_AnoAnterior As Double
    Public Property Taxa_AnoAnterior As Double
    Public Property Desconto_AnoAnterior As Double
    ''' <summary>
    ''' _AcertoRetroativos and _AcertoRetroativosPensoes are adjustments held apart from the
    ''' triples. _LdtoRetroIRSDetalhes keeps the detail rows by reference, exactly as the
    ''' constructor received them.
    ''' </summary>
    Public Property _AcertoRetroativos As Double
    Public Property _AcertoRetroativosPensoes As Double
    Public Property _LdtoRetroIRSDetalhes As List(Of DTOVencimentoDescontoIRSRetroDetail)
    Public Property _TributavelRescisao As Double
    Public Property _TaxaRescisao As Double
    Public Property _DescontoRescisao As Double
    ''' <summary>
    ''' Field order differs between groups. The year, pension, earlier-year and termination groups
    ''' run taxable, rate, withholding. The holiday, Christmas, supplementary-work and A68 groups
    ''' run taxable, withholding, rate. The constructor follows the same order, so mapping arguments
    ''' by position from one group to another picks the wrong field.
    ''' </summary>
    Public Property _TributavelSubFerias As Double
    Public Property _DescontoSubFerias As Double
    Public Property _TaxaAplicadaSubFerias As Double
    Public Property _TributavelSubNatal As Double
    Public Property _DescontoSubNatal As Double
    Public Property _TaxaAplicadaSubNatal As Double
    Public Property _TributavelTrabSuplementar As Double
    Public Property _DescontoTrabSuplementar As Double
    Public Property _TaxaTrabSuplementar As Double
    Public Property _TributavelTrabSuplementarAA As Double
    Public Property _DescontoTrabSuplementarAA As Double
    Public Property _TaxaTrabSuplementarAA As Double
    ''' <summary>
    ''' _CategoriaA23 is a single amount with no rate or withholding beside it, unlike the A68
    ''' category, which has all three.
    ''' </summary>
    Public Property _CategoriaA23 As Double
    Public Property _CategoriaA68Tributavel As Double
    Public Property _CategoriaA68Desconto As Double
    Public Property _CategoriaA68Taxa As Double
    ''' <summary>
    ''' The _FTaxa strings hold the formula text of the rates and are stored apart from the numeric
    ''' rates, so a rate and its text can disagree if the caller fills them from different sources.
    ''' </summary>
    Public Property _FTaxaTributavel As String
    Public Property _FTaxaFerias As String
    Public Property _FTaxaNatal As String
    Public Property _FTaxaPensoes As String
    Public Property _FTaxaRescisao As String
    Public Property _FTaxaTrabSupl As String
    Public Property _FTaxaA68 As String
    Public Property _FTaxaTributavelAA As String
    Public Property _FTaxaTrabSuplAA As String
    ''' <summary>
    ''' From _TributavelFeriasAA to _FTaxaA68AA, each group bundles four fields in the same order:
    ''' taxable, withholding, rate and formula text. _TributavelA23AA again has only the taxable
    ''' amount.
    ''' </summary>
    Public Property _TributavelFeriasAA As Double
    Public Property _DescontoFeriasAA As Double
    Public Property _TaxaAplicadaFeriasAA As Double
    Public Property _FTaxaFeriasAA As String
    Public Property _TributavelNatalAA As Double
    Public Property _DescontoNatalAA As Double
    Public Property _TaxaAplicadaNatalAA As Double
    Public Property _FTaxaNatalAA As String
    Public Property _TributavelPensoesAA As Double
    Public Property _DescontoPensoesAA As Double
    Public Property _TaxaAplicadaPensoesAA As Double
    Public Property _FTaxaPensoesAA As String
    Public Property _TributavelRescisaoAA As Double
    Public Property _DescontoRescisaoAA As Double
    Public Property _TaxaAplicadaRescisaoAA As Double
    Public Property _FTaxaRescisaoAA As String
    Public Property _TributavelA68AA As Double
    Public Property _DescontoA68AA As Double
    Public Property _TaxaAplicadaA68AA As Double
    Public Property _FTaxaA68AA As String
    Public Property _TributavelA23AA As Double
    ''' <summary>
    ''' _TributavelCalculoIRSRetroativos is the last field and the last constructor argument. It is
    ''' an amount of its own, not derived here from _AcertoRetroativos or the detail list.
    ''' </summary>
    Public Property _TributavelCalculoIRSRetroativos As Double

    ''' <summary>
    ''' Copies the 64 arguments into the properties of the same names, in declaration order, with no
    ''' validation or defaults, keeping the list argument by reference. As this is the only
    ''' constructor, every caller passes all of them positionally, and adding a field means changing
    ''' every call.
    ''' </summary>
    Public Sub New(ByVal PKVencimentoDescontoIRS As Integer, ByVal FKVencimento As Integer, ByVal TributavelAno As Double, ByVal TaxaAno As Double, ByVal DescontoAno As Double, ByVal TributavelPensoes As Double, ByVal TaxaPensoes As Double, ByVal DescontoPensoes As Double, ByVal TributavelAnoAnterior As Double, ByVal TaxaAnoAnterior As Double, ByVal DescontoAnoAnterior As Double, ByVal AcertoRetroativos As Double, ByVal AcertoRetroativosPensoes As Double, ByVal LdtoRetroIRSDetalhes As List(Of DTOVencimentoDescontoIRSRetroDetail), ByVal TributavelRescisao As Double, ByVal TaxaRescisao As Double, ByVal DescontoRescisao As Double, ByVal TributavelSubFerias As Double, ByVal DescontoSubFerias As Double, ByVal TaxaAplicadaSubFerias As Double, ByVal TributavelSubNatal As Double, ByVal DescontoSubNatal As Double, ByVal TaxaAplicadaSubNatal As Double, ByVal TributavelTrabSuplementar As Double, ByVal DescontoTrabSuplementar As Double, ByVal TaxaTrabSuplementar As Double, ByVal TributavelTrabSuplementarAA As Double, ByVal DescontoTrabSuplementarAA As Double, ByVal TaxaTrabSuplementarAA As Double, ByVal CategoriaA23 As Double, ByVal CategoriaA68Tributavel As Double, ByVal CategoriaA68Desconto As Double, ByVal CategoriaA68Taxa As Double, ByVal FTaxaTributavel As String, ByVal FTaxaFerias As String, ByVal FTaxaNatal As String, ByVal FTaxaPensoes As String, ByVal FTaxaRescisao As String, ByVal FTaxaTrabSupl As String, ByVal FTaxaA68 As String, ByVal FTaxaTributavelAA As String, ByVal FTaxaTrabSuplAA As String, ByVal TributavelFeriasAA As Double, ByVal DescontoFeriasAA As Double, ByVal TaxaAplicadaFeriasAA As Double, ByVal FTaxaFeriasAA As String, ByVal TributavelNatalAA As Double, ByVal DescontoNatalAA As Double, ByVal TaxaAplicadaNatalAA As Double, ByVal FTaxaNatalAA As String, ByVal TributavelPensoesAA As Double, ByVal DescontoPensoesAA As Double, ByVal TaxaAplicadaPensoesAA As Double, ByVal FTaxaPensoesAA As String, ByVal TributavelRescisaoAA As Double, ByVal DescontoRescisaoAA As Double, ByVal TaxaAplicadaRescisaoAA As Double, ByVal FTaxaRescisaoAA As String, ByVal TributavelA68AA As Double, ByVal DescontoA68AA As Double, ByVal TaxaAplicadaA68AA As Double, ByVal FTaxaA68AA As String, ByVal TributavelA23AA As Double, ByVal TributavelCalculoIRSRetroativos As Double)
        Me.PK_VencimentoDescontoIRS = PKVencimentoDescontoIRS
        Me.FK_Vencimento = FKVencimento
        Me.Tributavel_Ano = TributavelAno
        Me.Taxa_Ano = TaxaAno
        Me.Desconto_Ano = DescontoAno
        Me.Tributavel_Pensoes = TributavelPensoes
        Me.Taxa_Pensoes = TaxaPensoes
        Me.Desconto_Pensoes = DescontoPensoes
        Me.Tributavel_AnoAnterior = TributavelAnoAnterior
        Me.Taxa_AnoAnterior = TaxaAnoAnterior
        Me.Desconto_AnoAnterior = DescontoAnoAnterior
        Me._AcertoRetroativos = AcertoRetroativos
        Me._AcertoRetroativosPensoes = AcertoRetroativosPensoes
        Me._LdtoRetroIRSDetalhes = LdtoRetroIRSDetalhes
        Me._TributavelRescisao = TributavelRescisao
        Me._TaxaRescisao = TaxaRescisao
        Me._DescontoRescisao = DescontoRescisao
        Me._TributavelSubFerias = TributavelSubFerias
        Me._DescontoSubFerias = DescontoSubFerias
        Me._TaxaAplicadaSubFerias = TaxaAplicadaSubFerias
        Me._TributavelSubNatal = TributavelSubNatal
        Me._DescontoSubNatal = DescontoSubNatal
        Me._TaxaAplicadaSubNatal = TaxaAplicadaSubNatal
        Me._TributavelTrabSuplementar = TributavelTrabSuplementar
        Me._DescontoTrabSuplementar = DescontoTrabSuplementar
        Me._TaxaTrabSuplementar = TaxaTrabSuplementar
        Me._TributavelTrabSuplementarAA = TributavelTrabSuplementarAA
        Me._DescontoTrabSuplementarAA = DescontoTrabSuplementarAA
        Me._TaxaTrabSuplementarAA = TaxaTrabSuplementarAA
        Me._CategoriaA23 = CategoriaA23
        Me._CategoriaA68Tributavel = CategoriaA68Tributavel
        Me._CategoriaA68Desconto = CategoriaA68Desconto
        Me._CategoriaA68Taxa = CategoriaA68Taxa
        Me._FTaxaTributavel = FTaxaTributavel
        Me._FTaxaFerias = FTaxaFerias
        Me._FTaxaNatal = FTaxaNatal
        Me._FTaxaPensoes = FTaxaPensoes
        Me._FTaxaRescisao = FTaxaRescisao
        Me._FTaxaTrabSupl = FTaxaTrabSupl
        Me._FTaxaA68 = FTaxaA68
        Me._FTaxaTributavelAA = FTaxaTributavelAA
        Me._FTaxaTrabSuplAA = FTaxaTrabSuplAA
        Me._TributavelFeriasAA = TributavelFeriasAA
        Me._DescontoFeriasAA = DescontoFeriasAA
        Me._TaxaAplicadaFeriasAA = TaxaAplicadaFeriasAA
        Me._FTaxaFeriasAA = FTaxaFeriasAA
        Me._TributavelNatalAA = TributavelNatalAA
        Me._DescontoNatalAA = DescontoNatalAA
        Me._TaxaAplicadaNatalAA = TaxaAplicadaNatalAA
        Me._FTaxaNatalAA = FTaxaNatalAA
        Me._TributavelPensoesAA = TributavelPensoesAA
        Me._DescontoPensoesAA = DescontoPensoesAA
        Me._TaxaAplicadaPensoesAA = TaxaAplicadaPensoesAA
        Me._FTaxaPensoesAA = FTaxaPensoesAA
        Me._TributavelRescisaoAA = TributavelRescisaoAA
        Me._DescontoRescisaoAA = DescontoRescisaoAA
        Me._TaxaAplicadaRescisaoAA = TaxaAplicadaRescisaoAA
        Me._FTaxaRescisaoAA = FTaxaRescisaoAA
        Me._TributavelA68AA = TributavelA68AA
        Me._DescontoA68AA = DescontoA68AA
        Me._TaxaAplicadaA68AA = TaxaAplicadaA68AA
        Me._FTaxaA68AA = FTaxaA68AA
        Me._TributavelA23AA = TributavelA23AA
        Me._TributavelCalculoIRSRetroativos = TributavelCalculoIRSRetroativos
    End Sub

End Class

''' <summary>
''' The supplementary IRS withholding of a payslip (pay, holiday and Christmas subsidies, pensions,
''' earlier years), with the retroactive adjustments and their detail.
''' </summary>
Public Class DTOVencimentoDescIRSSuplementar

    ''' <summary>
    ''' Unlike the main IRS class, every group here runs taxable, rate, withholding, for pay,
    ''' holiday, Christmas, pensions and earlier years alike.
    ''' </summary>
    Public Property PK_VencimentoDescontoIRSSupl As Integer
    Public Property FK_Vencimento As Integer
    Public Property Valor_Tributavel As Double
    Public Property Taxa_Aplicada As Double
    Public Property Valor_Desconto As Double
    Public Property ValorTributavel_Ferias As Double
    Public Property TaxaAplicada_Ferias As Double
    Public Property ValorDesconto_Ferias As Double
    Public Property ValorTributavel_Natal As Double
    Public Property TaxaAplicada_Natal As Double
    Public Property ValorDesconto_Natal As Double
    Public Property Tributavel_Pensoes As Double
    Public Property Taxa_Pensoes As Double
    ''' <summary>
    ''' The pension withholding is named Descontos_Pensoes, in the plural, unlike the other
    ''' withholding fields here and in the main IRS class, and code that refers to it must use that
    ''' spelling.
    ''' </summary>
    Public Property Descontos_Pensoes As Double
    Public Property Tributavel_Anterior As Double
    Public Property Taxa_Anterior As Double
    Public Property Desconto_Anterior As Double
    ''' <summary>
    ''' There are four retroactive adjustments, for earlier years, holiday, Christmas and pensions,
    ''' and none for the plain pay group. _LDTOIRSRetroDetail carries the detail rows by reference.
    ''' </summary>
    Public Property _AcertoRetroativosAnosAnteriores As Double
    Public Property _AcertoRetroativosFerias As Double
    Public Property _AcertoRetroativosNatal As Double
    Public Property _AcertoRetroativosPensoes As Double
    Public Property _LDTOIRSRetroDetail As List(Of DTOVencimentoDescIRSRetroSuplDetail)

    ''' <summary>
    ''' Copies the 22 arguments in declaration order with no checks. As with the other deduction
    ''' detail rows, there is no parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal PKVencimentoDescontoIRSSupl As Integer, ByVal FKVencimento As Integer, ByVal ValorTributavel As Double, ByVal TaxaAplicada As Double, ByVal ValorDesconto As Double, ByVal ValorTributavelFerias As Double, ByVal TaxaAplicadaFerias As Double, ByVal ValorDescontoFerias As Double, ByVal ValorTributavelNatal As Double, ByVal TaxaAplicadaNatal As Double, ByVal ValorDescontoNatal As Double, ByVal TributavelPensoes As Double, ByVal TaxaPensoes As Double, ByVal DescontosPensoes As Double, ByVal TributavelAnterior As Double, ByVal TaxaAnterior As Double, ByVal DescontoAnterior As Double, ByVal AcertoRetroativosAnosAnteriores As Double, ByVal AcertoRetroativosFerias As Double, ByVal AcertoRetroativosNatal As Double, ByVal AcertoRetroativosPensoes As Double, ByVal LDTOIRSRetroDetail As List(Of DTOVencimentoDescIRSRetroSuplDetail))
        Me.PK_VencimentoDescontoIRSSupl = PKVencimentoDescontoIRSSupl
        Me.FK_Vencimento = FKVencimento
        Me.Valor_Tributavel = ValorTributavel
        Me.Taxa_Aplicada = TaxaAplicada
        Me.Valor_Desconto = ValorDesconto
        Me.ValorTributavel_Ferias = ValorTributavelFerias
        Me.TaxaAplicada_Ferias = TaxaAplicadaFerias
        Me.ValorDesconto_Ferias = ValorDescontoFerias
        Me.ValorTributavel_Natal = ValorTributavelNatal
        Me.TaxaAplicada_Natal = TaxaAplicadaNatal
        Me.ValorDesconto_Natal = ValorDescontoNatal
        Me.Tributavel_Pensoes = TributavelPensoes
        Me.Taxa_Pensoes = TaxaPensoes
        Me.Descontos_Pensoes = DescontosPensoes
        Me.Tributavel_Anterior = TributavelAnterior
        Me.Taxa_Anterior = TaxaAnterior
        Me.Desconto_Anterior = DescontoAnterior
        Me._AcertoRetroativosAnosAnteriores = AcertoRetroativosAnosAnteriores
        Me._AcertoRetroativosFerias = AcertoRetroativosFerias
        Me._AcertoRetroativosNatal = AcertoRetroativosNatal
        Me._AcertoRetroativosPensoes = AcertoRetroativosPensoes
        Me._LDTOIRSRetroDetail = LDTOIRSRetroDetail
    End Sub

End Class

''' <summary>
''' One stored detail line of a payslip's retroactive IRS.
''' </summary>
Public Class DTOVencimentoDescontoIRSRetroDetail

    ''' <summary>
    ''' Holds only the row key and the payslip key. _LdtoRetroIRSDetalhes in
    ''' DTOVencimentoDescontoIRS is a list of these.
    ''' </summary>
    Public Property PK_VencimentosDescontosIRSRetroDetalhe As Integer
    Public Property FK_Vencimento As Integer

End Class

''' <summary>
''' One stored detail line of a payslip's retroactive supplementary IRS.
''' </summary>
Public Class DTOVencimentoDescIRSRetroSuplDetail

    ''' <summary>
    ''' Like the retroactive IRS detail, it holds just the row key and the payslip key, and
    ''' DTOVencimentoDescIRSSuplementar keeps a list of these in _LDTOIRSRetroDetail. No constructor
    ''' is declared, so the default one leaves both keys at 0.
    ''' </summary>
    Public Property PK_VencimentosDescontosIRSSuplRetroDetalhe As Integer
    Public Property FK_Vencimento As Integer

End Class

End Namespace
