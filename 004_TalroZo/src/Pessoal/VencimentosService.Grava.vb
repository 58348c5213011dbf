Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>Stores each part of a payslip in its table of the payroll database (one row per part, keyed by the payslip).</summary>
Partial Public Class VencimentosService

    ''' <summary>Stores the payslip's RubricaPrincipal part in VencimentosBase (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_RubricaPrincipal(ByVal PKVencimento As Integer, ByVal DTO As DTOVencRubricaPrincipal, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosBase(DTO.PK_VencimentoBase)
        DR.Fk_Vencimento = PKVencimento
        DR.ValorProcessar = DTO.Valor_Processar
        DR.Vencimento = DTO.Vencimento_Base
        DR.AlteracoesObrigatorias = DTO.Alteracoes_Obrigatorias
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoBase = DR.Pk_VencimentoBase
    End Sub

    ''' <summary>Stores the payslip's SubsidioRefeicao part in VencimentosSubsidioRefeicao (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_SubsidioRefeicao(ByVal PKVencimento As Integer, ByVal DTO As DTOVencSubsidioRefeicao, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubsidioRefeicao(DTO.PK_VencimentoSubRefeicao)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoSubRefeicao = DR.Pk_VencimentosSubsidioRefeicao
    End Sub

    ''' <summary>Stores the payslip's SubsidioFeriasNatal part in VencimentosSubFeriasNatal (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_SubsidioFeriasNatal(ByVal PKVencimento As Integer, ByVal DTO As DTOVencSFN, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubFeriasNatal(DTO.PK_VencimentoSubFeriasNatal)
        DR.Fk_Vencimento = PKVencimento
        DR.TotalF = CInt(DTO.Total_F)
        DR.TotalRF = DTO.Total_RF
        DR.TotalRN = DTO.Total_RN
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoSubFeriasNatal = DR.Pk_VencimentoSubFeriasNatal
    End Sub

    ''' <summary>Stores the payslip's Doenca part in VencimentosDoenca (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_Doenca(ByVal PKVencimento As Integer, ByVal DTO As DTOVencDoenca, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosDoenca(DTO.PK_VencimentoDoenca)
        DR.Fk_Vencimento = PKVencimento
        DR.DiasZeroPerc = DTO.Dias_ZeroPerc
        DR.ValorDiasZeroPerc = DTO.ValorDias_ZeroPerc
        DR.DiasNoventaPerc = DTO.Dias_90Perc
        DR.ValorDiasNoventaPerc = DTO.ValorDias_90Perc
        DR.ValorFinalNoventaPerc = DTO.ValorFinalDias_90Perc
        DR.DiasCemPerc = DTO.Dias_100Perc
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoDoenca = DR.Pk_VencimentosDoenca
    End Sub

    ''' <summary>Stores the payslip's SubsidioFamilia part in VencimentosSubsidioFamiliar (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_SubsidioFamilia(ByVal PKVencimento As Integer, ByVal DTO As DTOVencSubsidioFamiliar, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubsidioFamiliar(DTO.PK_VencSubsidioFamiliar)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencSubsidioFamiliar = DR.Pk_VencimentosSubsidioFamiliar
    End Sub

    ''' <summary>Stores the payslip's HorasExtras part in VencimentosHorasExtraordinaria (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_HorasExtras(ByVal PKVencimento As Integer, ByVal FKPessoal As Integer, ByVal DTO As DTOVencHoraExtraordinaria, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosHorasExtraordinaria(DTO.PK_VencHoraExtraordinaria)
        DR.Fk_Vencimento = PKVencimento
        DR.Horas1D_L = DTO._Horas1DL
        DR.Valor1D_L = DTO._Valor1DL
        DR.Horas2D_L = DTO._Horas2DL
        DR.Valor2D_L = DTO._Valor2DL
        DR.Horas1N_L = DTO._Horas1NL
        DR.Valor1N_L = DTO._Valor1NL
        DR.Horas2N_L = DTO._Horas2NL
        DR.Valor2N_L = DTO._Valor2NL
        DR.Horas1D_Lr = DTO._Horas1DLR
        DR.Valor1D_Lr = DTO._Valor1DLR
        DR.Horas2D_Lr = DTO._Horas2DLR
        DR.Valor2D_Lr = DTO._Valor2DLR
        DR.Horas1N_Lr = DTO._Horas1NLR
        DR.Valor1N_Lr = DTO._Valor1NLR
        DR.Horas2N_Lr = DTO._Horas2NLR
        DR.Valor2N_Lr = DTO._Valor2NLR
        DR.Coef1D = DTO.Coef1_D
        DR.Horas1D = DTO.Hora1_D
        DR.Valor1D = DTO.Valor1_D
        DR.Coef2D = DTO.Coef2_D
        DR.Horas2D = DTO.Hora2_D
        DR.Valor2D = DTO.Valor2_D
        DR.Coef1N = DTO.Coef1_N
        DR.Horas1N = DTO.Hora1_N
        DR.Valor1N = DTO.Valor1_N
        DR.Coef2N = DTO.Coef2_N
        DR.Horas2N = DTO.Hora2_N
        DR.Valor2N = DTO.Valor2_N
        DR.Coef1DR = DTO.Coef1_DR
        DR.Horas1DR = DTO.Hora1_DR
        DR.Valor1DR = DTO.Valor1_DR
        DR.Coef2DR = DTO.Coef2_DR
        DR.Horas2DR = DTO.Hora2_DR
        DR.Valor2DR = DTO.Valor2_DR
        DR.Coef1NR = DTO.Coef1_NR
        DR.Horas1NR = DTO.Hora1_NR
        DR.Valor1NR = DTO.Valor1_NR
        DR.Coef2NR = DTO.Coef2_NR
        DR.Horas2NR = DTO.Hora2_NR
        DR.Valor2NR = DTO.Valor2_NR
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencHoraExtraordinaria = DR.Pk_VencimentosHorasExtraordinaria
    End Sub

    ''' <summary>Stores the payslip's AbonoFalhas part in VencimentosAbonoFalha (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_AbonoFalhas(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoFalhas, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosAbonoFalha(DTO.PK_VencimentoAbonoFalhas)
        DR.Fk_Vencimento = PKVencimento
        DR.NumeroDiasAbono = DTO.Numero_Dias
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbonoFalhas = DR.Pk_VencimentosAbonoFalha
    End Sub

    ''' <summary>Stores the payslip's TrabalhoNocturno part in VencimentosTrabalhoNocturno (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_TrabalhoNocturno(ByVal PKVencimento As Integer, ByVal DTO As DTOVencTrabalhoNocturno, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosTrabalhoNocturno(DTO.PK_VencTrabalhoNocturno)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencTrabalhoNocturno = DR.Pk_VencimentosTrabalhoNocturno
    End Sub

    ''' <summary>Stores the payslip's CessacaoFuncoes part in VencimentosCessacaoFunco (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_CessacaoFuncoes(ByVal PKVencimento As Integer, ByVal DTO As DTOVencCessacaoFuncoes, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosCessacaoFunco(DTO.PK_VencimentoCessacaoFuncoes)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoCessacaoFuncoes = DR.Pk_VencimentosCessacaoFunco
    End Sub

    ''' <summary>Stores the payslip's OutrosAbonos part in VencimentosOutrosAbono (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_OutrosAbonos(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal TemSuplemento As Boolean, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosOutrosAbono(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosOutrosAbono
    End Sub

    ''' <summary>Stores the payslip's BolsaEstudo part in VencimentosBolsaEstudo (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_BolsaEstudo(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String, ByVal BolsaEstagio As Boolean)
        Dim DR As New VencimentosBolsaEstudo(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosBolsaEstudo
    End Sub

    ''' <summary>Stores the payslip's PrestacoesFamiliares part in VencimentosPrestacoesFamiliare (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_PrestacoesFamiliares(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosPrestacoesFamiliare(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosPrestacoesFamiliare
    End Sub

    ''' <summary>Stores the payslip's OutrasPensoes part in VencimentosOutrasPenso (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_OutrasPensoes(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosOutrasPenso(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosOutrasPenso
    End Sub

    ''' <summary>Stores the payslip's PremioDesempenho part in VencimentosPremioDesempenho (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_PremioDesempenho(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosPremioDesempenho(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosPremioDesempenho
    End Sub

    ''' <summary>Stores the payslip's Gratificacoes part in VencimentosGratificaco (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_Gratificacoes(ByVal PKVencimento As Integer, ByVal DTO As DTOVencGratificacaoSuplemento, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosGratificaco(DTO.PK_VencGratificacaoSuplemento)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencGratificacaoSuplemento = DR.Pk_VencimentosGratificaco
    End Sub

    ''' <summary>Stores the payslip's Suplementos part in VencimentosSuplemento (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_Suplementos(ByVal PKVencimento As Integer, ByVal DTO As DTOVencGratificacaoSuplemento, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSuplemento(DTO.PK_VencGratificacaoSuplemento)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencGratificacaoSuplemento = DR.Pk_VencimentosSuplemento
    End Sub

    ''' <summary>Stores the payslip's Parentalidade part in VencimentosParentalidade (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_Parentalidade(ByVal PKVencimento As Integer, ByVal DTO As DTOVencParentalidade, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosParentalidade(DTO.PK_VencimentoParentalidade)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoParentalidade = DR.Pk_VencimentoParentalidade
    End Sub

    ''' <summary>Stores the payslip's AcidentesServico part in VencimentosAcidente (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_AcidentesServico(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAcidenteTrabalho, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosAcidente(DTO.PK_VencimentoAcidente)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAcidente = DR.Pk_VencimentosAcidente
    End Sub

    ''' <summary>Stores the payslip's SubsidioDesemprego part in VencimentosSubsidioDesemprego (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_SubsidioDesemprego(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubsidioDesemprego(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosSubsidioDesemprego
    End Sub

    ''' <summary>Stores the payslip's AjudasCusto part in VencimentosAjudasCusto (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_AjudasCusto(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosAjudasCusto(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosAjudasCusto
    End Sub

    ''' <summary>Stores the payslip's AjudasCustoExames part in VencimentosAjudasCustoExame (its row, by its key, else a new one).</summary>
    Public Sub GravaVencimento_AjudasCustoExames(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosAjudasCustoExame(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosAjudasCustoExame
    End Sub

    ''' <summary>Stores the lines of the payslip's ADSE deduction.</summary>
    Public Sub GravaDesconto_ADSE(ByVal LADSE As List(Of DTOVencimentoDescontoADSE), ByVal PKVencimento As Integer, ByVal ValorDesconto As Double, ByVal LogUtilizadorIP As String)
        If LADSE Is Nothing Then Exit Sub
        For Each L As DTOVencimentoDescontoADSE In LADSE
            Dim DR As New VencimentosDescontosADSE(L.PK_VencimentoDescontoADSE)
            DR.Fk_Vencimento = PKVencimento
            DR.ADSEFacultativa = L.ADSE_Facultativa
            DR.TipoMovimento = L.Tipo_Movimento
            DR.AnoDesconto = L.Ano_Desconto
            DR.MesDesconto = L.Mes_Desconto
            DR.Remuneracao = L.Valor_Remuneracao
            DR.ValorDesconto = L.Valor_Desconto
            DR.ValorEntidade = L.Valor_Entidade
            DR.RemuneracaoEntidade = L.Remuneracao_Entidade
            DR.Save(LogUtilizadorIP)
            L.PK_VencimentoDescontoADSE = DR.Pk_VencimentosDescontosADSE
        Next
    End Sub

    ''' <summary>Stores the payslip's IRS deduction detail.</summary>
    Public Sub GravaDesconto_IRS(ByVal DTO As DTOVencimentoDescontoIRS, ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosDescontosIR(DTO.PK_VencimentoDescontoIRS)
        DR.Fk_Vencimento = PKVencimento
        DR.ValorTributavelCorrenteAno = DTO.Tributavel_Ano
        DR.TaxaAplicadaCorrenteAno = DTO.Taxa_Ano
        DR.DescontoCorrenteAno = CInt(DTO.Desconto_Ano)
        DR.ValorTributavelPensoes = DTO.Tributavel_Pensoes
        DR.TaxaAplicadaPensoes = DTO.Taxa_Pensoes
        DR.DescontoPensoes = DTO.Desconto_Pensoes
        DR.ValorTributavelAnosAnteriores = DTO.Tributavel_AnoAnterior
        DR.TaxaAplicadaAnosAnteriores = DTO.Taxa_AnoAnterior
        DR.DescontoAnosAnteriores = DTO.Desconto_AnoAnterior
        DR.AcertoRetroativos = DTO._AcertoRetroativos
        DR.AcertoRetroativosPensoes = DTO._AcertoRetroativosPensoes
        DR.TributavelRescicao = DTO._TributavelRescisao
        DR.TaxalRescicao = DTO._TaxaRescisao
        DR.TotalRescicao = DTO._DescontoRescisao
        DR.TributavelSubFerias = DTO._TributavelSubFerias
        DR.DescontoSubFerias = DTO._DescontoSubFerias
        DR.TaxaAplicadaSubFerias = DTO._TaxaAplicadaSubFerias
        DR.TributavelSubNatal = DTO._TributavelSubNatal
        DR.DescontoSubNatal = DTO._DescontoSubNatal
        DR.TaxaAplicadaSubNatal = DTO._TaxaAplicadaSubNatal
        DR.TributavelTrabSuplementar = DTO._TributavelTrabSuplementar
        DR.DescontoTrabSuplementar = DTO._DescontoTrabSuplementar
        DR.TaxaTrabSuplementar = DTO._TaxaTrabSuplementar
        DR.TributavelTrabSuplementarAA = DTO._TributavelTrabSuplementarAA
        DR.DescontoTrabSuplementarAA = DTO._DescontoTrabSuplementarAA
        DR.TaxaTrabSuplementarAA = DTO._TaxaTrabSuplementarAA
        DR.CategoriaA23 = DTO._CategoriaA23
        DR.CategoriaA68Tributavel = DTO._CategoriaA68Tributavel
        DR.CategoriaA68Desconto = DTO._CategoriaA68Desconto
        DR.CategoriaA68Taxa = DTO._CategoriaA68Taxa
        DR.FTaxaTributavel = DTO._FTaxaTributavel
        DR.FTaxaFerias = DTO._FTaxaFerias
        DR.FTaxaNatal = DTO._FTaxaNatal
        DR.FTaxaPensoes = DTO._FTaxaPensoes
        DR.FTaxaRescisao = DTO._FTaxaRescisao
        DR.FTaxaTrabSupl = DTO._FTaxaTrabSupl
        DR.FTaxaA68 = DTO._FTaxaA68
        DR.FTaxaTributavelAA = DTO._FTaxaTributavelAA
        DR.FTaxaTrabSuplAA = DTO._FTaxaTrabSuplAA
        DR.TributavelFeriasAA = DTO._TributavelFeriasAA
        DR.DescontoFeriasAA = DTO._DescontoFeriasAA
        DR.TaxaAplicadaFeriasAA = DTO._TaxaAplicadaFeriasAA
        DR.FTaxaFeriasAA = DTO._FTaxaFeriasAA
        DR.TributavelNatalAA = DTO._TributavelNatalAA
        DR.DescontoNatalAA = DTO._DescontoNatalAA
        DR.TaxaAplicadaNatalAA = DTO._TaxaAplicadaNatalAA
        DR.FTaxaNatalAA = DTO._FTaxaNatalAA
        DR.TributavelPensoesAA = DTO._TributavelPensoesAA
        DR.DescontoPensoesAA = DTO._DescontoPensoesAA
        DR.TaxaAplicadaPensoesAA = DTO._TaxaAplicadaPensoesAA
        DR.FTaxaPensoesAA = DTO._FTaxaPensoesAA
        DR.TributavelRescisaoAA = DTO._TributavelRescisaoAA
        DR.DescontoRescisaoAA = DTO._DescontoRescisaoAA
        DR.TaxaAplicadaRescisaoAA = DTO._TaxaAplicadaRescisaoAA
        DR.FTaxaRescisaoAA = DTO._FTaxaRescisaoAA
        DR.TributavelA68AA = DTO._TributavelA68AA
        DR.DescontoA68AA = DTO._DescontoA68AA
        DR.TaxaAplicadaA68AA = DTO._TaxaAplicadaA68AA
        DR.FTaxaA68AA = DTO._FTaxaA68AA
        DR.TributavelA23AA = DTO._TributavelA23AA
        DR.TributavelCalculoIRSRetroativos = DTO._TributavelCalculoIRSRetroativos
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoDescontoIRS = DR.Pk_VencimentoDescontoIRS
    End Sub

    ''' <summary>Stores the payslip's supplementary IRS deduction detail.</summary>
    Public Sub GravaDesconto_IRSSuplementar(ByVal DTO As DTOVencimentoDescIRSSuplementar, ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosDescontosIRSSupl(DTO.PK_VencimentoDescontoIRSSupl)
        DR.Fk_Vencimento = PKVencimento
        DR.ValorTributavel = DTO.Valor_Tributavel
        DR.TaxaAplicada = DTO.Taxa_Aplicada
        DR.ValorDesconto = DTO.Valor_Desconto
        DR.ValorTributavelFerias = DTO.ValorTributavel_Ferias
        DR.TaxaAplicadaFerias = DTO.TaxaAplicada_Ferias
        DR.ValorDescontoFerias = DTO.ValorDesconto_Ferias
        DR.ValorTributavelNatal = DTO.ValorTributavel_Natal
        DR.TaxaAplicadaNatal = DTO.TaxaAplicada_Natal
        DR.ValorDescontoNatal = DTO.ValorDesconto_Natal
        DR.ValorTributavelPensoes = DTO.Tributavel_Pensoes
        DR.TaxaAplicadaPensoes = DTO.Taxa_Pensoes
        DR.ValorDescontoPensoes = DTO.Descontos_Pensoes
        DR.ValorTributavelAnosAnteriores = DTO.Tributavel_Anterior
        DR.TaxaAplicadaAnosAnteriores = DTO.Taxa_Anterior
        DR.ValorDescontoAnosAnteriores = DTO.Desconto_Anterior
        DR.AcertoRetroativos = DTO._AcertoRetroativosAnosAnteriores
        DR.AcertoRetroativosFerias = DTO._AcertoRetroativosFerias
        DR.AcertoRetroativosNatal = DTO._AcertoRetroativosNatal
        DR.AcertoRetroativosPensoes = DTO._AcertoRetroativosPensoes
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoDescontoIRSSupl = DR.Pk_VencimentoDescontoIRSSupl
    End Sub

    ''' <summary>Stores the lines of the payslip's CGA deduction.</summary>
    Public Sub GravaDesconto_CGA(ByVal LCGA As List(Of DTOVencimentoDescontoCGA), ByVal PKVencimento As Integer, ByVal ValorDesconto As Double, ByVal LogUtilizadorIP As String)
        If LCGA Is Nothing Then Exit Sub
        For Each L As DTOVencimentoDescontoCGA In LCGA
            Dim DR As New VencimentosDescontosCGA(L.PK_VencimentoDescontoCGA)
            DR.Fk_Vencimento = PKVencimento
            DR.Fk_CodigoSituacaoCGA = L.FK_CodigoSituacao
            DR.CodigoMovimento = CStr(L.Codigo_Movimento)
            DR.NumeroDias = L.Numero_Dias
            DR.CategoriaProfissional = L.Categoria_Profissional
            DR.HorarioParcial = CStr(L.Horario_Parcial)
            DR.HorarioCompleto = CStr(L.Horario_Completo)
            DR.NivelVencimento = CStr(L.Nivel_Vencimento)
            DR.Remuneracao = L.Valor_Remuneracao
            DR.EntidadePatronal = L.Valor_Entidade
            If L.Data_Efeito <> "" Then DR.DataEfeito = GLOBAL_.UtilService.CDateMinha(L.Data_Efeito)
            DR.NumeroPrestacao = L.Numero_Prestacao
            DR.TotalPrestacoes = L.Total_Prestacoes
            DR.InseriuRegistoManual = L.Registo_Manual
            DR.CodigoRegisto = L.Codigo_Registo
            DR.Save(LogUtilizadorIP)
            L.PK_VencimentoDescontoCGA = DR.Pk_VencimentoDescontoCGA
        Next
    End Sub

    ''' <summary>Stores the lines of the payslip's Social Security deduction.</summary>
    Public Sub GravaDesconto_SS(ByVal LSS As List(Of DTOVencimentoDescontoSS), ByVal PKVencimento As Integer, ByVal ValorDesconto As Double, ByVal LogUtilizadorIP As String)
        If LSS Is Nothing Then Exit Sub
        For Each L As DTOVencimentoDescontoSS In LSS
            Dim DR As New VencimentosDescontosSegSocial(L.PK_VencimentoDescontoSS)
            DR.Fk_Vencimento = PKVencimento
            DR.AnoMesReferencia = L.AnoMes_Referencia
            DR.NumeroDias = L.Numero_Dias
            DR.ValorAbono = L.Valor_Abono
            DR.SinalRemun = L.Sinal_Remuneracao
            DR.TaxaAplicada = L.Taxa_Aplicada
            DR.ValorDesconto = L.Valor_Desconto
            DR.Save(LogUtilizadorIP)
            L.PK_VencimentoDescontoSS = DR.Pk_VencimentoDescontoSegSocial
        Next
    End Sub
End Class
End Namespace
