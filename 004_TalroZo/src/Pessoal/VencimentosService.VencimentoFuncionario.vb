' Produces the complete monthly salary record of one staff member, for a given school, year, month
' and funding source. It either reloads a stored record or computes a new one. Angola requests are
' passed whole to a separate service. Every other request runs through a fixed sequence of rubric
' calculators. Each calculator receives the running list of allowance lines and returns that list,
' possibly changed, together with its own summary object. Career progression, sick-leave
' recalculation and several school- or period-specific corrections then rewrite allowance values,
' and only after that are deductions and totals derived from the final list.
#Region "Imports"
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports SubSonic
Imports InovarDal.Pessoal
Imports InovarDal
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOs
Imports MilaLia.Utilizadores
Imports TalroZo.GLOBAL_
Imports System.Web.Hosting
Imports MilaLia.Auxilio
Imports TalroZo.Pessoal.Vencimentos.SFN
Imports TalroZo.Pessoal.Vencimentos.Subsidios
Imports TalroZo.Pessoal.Vencimentos.TrabalhoNocturno
Imports TalroZo.Pessoal.Vencimentos.HorasExtraordinarias
Imports i9.Services
Imports MilaLia.Avaliacoes
Imports TalroZo.Pessoal.Vencimentos.Gratificacoes
Imports TalroZo.Pessoal.Vencimentos.Doenca
Imports TalroZo.Pessoal.Vencimentos.OutrosAbonos
Imports TalroZo.Pessoal.Vencimentos.Suplementos
Imports MilaLia.E360WsProxy
Imports TalroZo.Pessoal.Vencimentos.Parentalidade
Imports TalroZo.Pessoal.Vencimentos.AcidentesServico
Imports TalroZo.Pessoal.Vencimentos.SubsidioRefeicao
Imports TalroZo.Pessoal.Vencimentos.FaltasVencimentos
Imports BelmeRex.API
Imports MilaLia.Core

#End Region

Namespace Pessoal
Partial Public Class VencimentosService

    ''' <summary>
    ''' Returns the assembled DTOVencimento with every rubric summary, the allowance and deduction
    ''' lists and, for new records, the totals. IDVencimentoOptional replaces the lookup of an
    ''' existing record, and a negative value forces a fresh computation as if nothing were stored
    ''' or processed. HorarioSemanalParaRecalculo, HorarioCompletoParaRecalculo,
    ''' VencimentoBaseForcado, NIFEscola and EscolaContinente act on the non-Angola path through
    ''' DaVencimento_DadosFunc; EscolaContinente also gates the salary-table update near the end.
    ''' </summary>
    Public Function DaVencimentoFuncionario(ByVal IDEscola As Integer,
                                                    ByVal PKPessoal As Integer,
                                                    ByVal Ano As Integer,
                                                    ByVal Mes As Integer,
                                                    ByVal FonteFinanc As Integer,
                                                    ByVal AtividadePorDefeito As Integer,
                                                    ByVal HorarioSemanalParaRecalculo As Double,
                                                    ByVal EscolaContinente As Boolean,
                                                    ByVal TipoProcessamento As String,
                                                    ByVal IDVencimentoOptional As Integer,
                                                    ByVal LogUtilizadorIP As String,
                                                    ByVal EscolaMultiMoeda As Boolean,
                                                    ByVal HorarioCompletoParaRecalculo As Double,
                                                    ByVal Angola As Boolean,
                                                    ByVal VencimentoBaseForcado As Double,
                                                    ByVal NIFEscola As String,
                                                    ByVal CaboVerde As Boolean) As DTOVencimento


        'USED FOR SIMULACAO ALSO --- altteram IDVencimentoOptional

        If Angola Then
            ' On the Angola path the service's result is returned unchanged. EscolaContinente is
            ' passed as False, and VencimentoBaseForcado and NIFEscola are not forwarded, so on
            ' this path those three arguments have no effect.
            Dim objPessoalAngola As New VencimentosAngolaService
            Dim DTOVenc As DTOVencimento = objPessoalAngola.GetVencimentoFuncionario(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, AtividadePorDefeito, HorarioSemanalParaRecalculo, False, TipoProcessamento, IDVencimentoOptional, LogUtilizadorIP, EscolaMultiMoeda, HorarioCompletoParaRecalculo, CaboVerde)
            Return DTOVenc
        End If


        Dim DTOVenc_Func As DTOVencimento
        Dim UtlVencSrv As New UtilVencimentosService()
        Dim objUtilVencFaltas As New UtilVencimentosFaltasService()
        Dim objPessoalService As New PessoalService
        ' Period and person are set in the constructor; the rubric fields are filled one by one
        ' below and may stay unset when a calculator returns no entry.
        DTOVenc_Func = New DTOVencimento(PKPessoal, Ano, Mes, True)
        ' Running allowance list passed into every rubric calculator. Each loop below replaces it
        ' with the calculator's returned list, so the call order decides which earlier lines each
        ' calculator can see and change.
        Dim list_Abonos As New List(Of DTOVencimentoAbono)

        Dim NumDiasUteisMes As Integer
        Dim DataRefDescSS As String = ""

        ' Working-day count for the school's month; it is consumed by the meal-subsidy and
        ' holiday/Christmas rubrics.
        NumDiasUteisMes = UtlVencSrv.DaDiasUteisMes(IDEscola, Ano, Mes)

        Dim TipoIRSPorDefeito As Integer

        Dim CfgServ As New ConfiguracoesService
        ' Read once; later used by the principal rubric and the salary-table update.
        TipoIRSPorDefeito = CfgServ.GetConfigTipoTaxaIRSRetroativos()
        Dim IDVencimento As Integer = IDVencimentoOptional
        ' When no override is given, the stored record's key is looked up. A result of zero means
        ' no record exists, and zero is the test for "new salary" everywhere below.
        If IDVencimento = 0 Then
            IDVencimento = UtlVencSrv.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes, FonteFinanc)
        End If


        ' Builds the "01-MM-YYYY" reference string with the month zero-padded; for example Mes 3
        ' gives "01-03-" followed by the year. Months above 12 are first mapped to their normal
        ' month, so the string always carries a month from 1 to 12.
        If Mes <= 12 Then
            DataRefDescSS = "01-" + If(Mes < 10, "0", "") + Mes.ToString + "-" + Ano.ToString
        Else
            Dim MesNormal As Integer = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
            DataRefDescSS = "01-" + If(MesNormal < 10, "0", "") + MesNormal.ToString + "-" + Ano.ToString
        End If


        ' Social-security deduction flag at the reference date. The same date string is later
        ' handed to DaVencimento_VencDescontos, so the flag and the deductions refer to the same
        ' day.
        Dim BitPessoaTemDescontoSS As Boolean = objPessoalService.VerificaPessoaTemDescontoSS(PKPessoal, DataRefDescSS)
        ' Starts equal to the social-security flag; only a multi-currency school whose person
        ' lacks that deduction gets the second check. This flag, not the social-security one, goes
        ' to the sick-leave and parental rubrics.
        Dim BitPessoaTemDescontoESol As Boolean = BitPessoaTemDescontoSS
        If EscolaMultiMoeda Then
            If Not BitPessoaTemDescontoSS Then
                Dim objPessoalNovoService As New PessoalService
                BitPessoaTemDescontoESol = objPessoalNovoService.checkPessoalTemDescontoX(PKPessoal, 80)
            End If
        End If

        ' Whether this school, person and month were already processed. It is consumed by the
        ' meal, family-subsidy, bonus, supplement and parental rubrics.
        Dim CheckVencimentoJaProcessado As Boolean = UtlVencSrv.CheckVencimentoJaProcessado(IDEscola, PKPessoal, Ano, Mes)

        ' A negative identifier resets to zero and clears the processed flag, so every "new
        ' salary" branch below runs, as for a simulation.
        If IDVencimento < 0 Then
            IDVencimento = 0
            CheckVencimentoJaProcessado = False
        End If

        ' DADOS DO FUNCIONÁRIO , falta o vencimento base e horario 
        Dim Pessoa As New InovarDal.DALPESSOAL.Pessoal(PKPessoal)

        ' Trimmed so that padded values still compare equal to "S". This flag selects which
        ' rubrics apply further down.
        Dim BitIsDocente As Boolean = (Trim(Pessoa.Docente) = "S")

        Dim BitPessoaInactiva As Boolean = False
        Dim IDCategoria As Integer = 0
        ' Inactive only when Activo is known, no stored record exists and the person is not
        ' active. Inactive persons pass an hourly salary of zero to the principal and SFN rubrics
        ' only; the other rubrics still receive the loaded value.
        If Pessoa.ActivoHasValue Then BitPessoaInactiva = ((IDVencimento = 0) And (Not Pessoa.Activo))
        ' A category left at zero skips the intern check and matches neither special category in
        ' the multi-currency block.
        If Pessoa.Id_CategoriaHasValue Then
            IDCategoria = Pessoa.Id_Categoria
        End If

        Dim BitEstagiario As Boolean = False

        ' Intern status is checked only for a teacher with a category and no stored record; stored
        ' records always keep False. The flag feeds the principal rubric and the second
        ' study-grant call.
        If BitIsDocente Then
            If IDCategoria <> 0 Then
                If IDVencimento = 0 Then
                    Dim TbSrv As New TabelasGeraisService
                    BitEstagiario = TbSrv.CheckCategoriaProfissionalEstagiario(IDCategoria)
                End If
            End If
        End If

        Dim pesNewService = New PessoalServiceNew()

        ' Only the overtime rubric reads this flag.
        Dim BitIsDoc1Ciclo = pesNewService.CheckDocente_1Ciclo(IDCategoria, 0)

        'TODOS OS DTO'S DE VENCIMENTO TEM O CÓDIGO VENCIMENTONEVE em lugar de Vencimento


        ' Pessoal
        DTOVenc_Func.FK_Pessoal = PKPessoal
        DTOVenc_Func.Ano_Vencimento = Ano
        DTOVenc_Func.Mes_Vencimento = Mes

        ' BOOL MES_BLOQUEADO
        DTOVenc_Func.Mes_Bloqueado = UtlVencSrv.VerificaAnoMesBloqueado(IDEscola, Ano, Mes)

        ' Dados do Vencimento --> CATEFORIA, HORARIO, FORMULA CALCULO SERV_1, MARCADOR COMPL_DIAS UTEIS, BITS TEMPO SERVIÇO, 
        DTOVenc_Func.Vencimentos_DadosFunc = DaVencimento_DadosFunc(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, AtividadePorDefeito, HorarioSemanalParaRecalculo, EscolaContinente, TipoProcessamento, HorarioCompletoParaRecalculo, VencimentoBaseForcado, NIFEscola)


        ' Becomes True only when a real progression record is applied. It then lowers the parental
        ' base and triggers UpdateValoresProgressaoCarreiraVencimento near the end.
        Dim BitMudouIndice As Boolean = False

        '20181010 PROGRESSAO CARREIRA -  VENCIMENTO BASE /// INDICE

        Dim HardUpdateAtivado As Boolean = False
        ' Declared outside the block because the SFN, parental and final progression steps read
        ' it. It may stay Nothing.
        Dim pcAutoPadraoIndiceDTO As DTOPessoalProgressaoCarreira = Nothing

        'EASY PARA EXISTIR PROGRESSAO CRIADA SEM A DE MANUAIS IMPLEMENTADA
        HardUpdateAtivado = True

        ' The flag is set to True just above, so this block always runs.
        If HardUpdateAtivado Then


            ' The lookup runs for stored records too, and its result still reaches the SFN rubric;
            ' the salary fields are overwritten only for new records, below.
            pcAutoPadraoIndiceDTO = New ProgressaoCarreiraService().GetFuncionarioProgressaoParaVencimento(PKPessoal, Ano, Mes, DTOVenc_Func.Vencimentos_DadosFunc)


            If IDVencimento = 0 Then
                'UPDATE VALOR VENCIMENTO_ BIT or .... se nova mudança auto de data detete return ai

                'CO - PROGRESSAO CARREIRA BASE && NOT ONLY FROM COMPL_DIAS_UTEIS_T3
                If Not pcAutoPadraoIndiceDTO Is Nothing Then
                    ' A negative _PKRegisto means no progression record: the current values are
                    ' copied as they are. The index is copied only when it is nonzero, so a zero
                    ' never wipes the loaded index, and BitMudouIndice stays False.
                    If pcAutoPadraoIndiceDTO._PKRegisto < 0 Then
                        'IGNORE INITIAL ETC
                        If pcAutoPadraoIndiceDTO._IndiceAtual <> 0 Then
                            DTOVenc_Func.Vencimentos_DadosFunc.Indice_Vencimento = pcAutoPadraoIndiceDTO._IndiceAtual
                        End If
                        DTOVenc_Func.Vencimentos_DadosFunc.Vencimentos_Base = pcAutoPadraoIndiceDTO._VencimentoBaseAtual
                        DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario = pcAutoPadraoIndiceDTO._VencimentoHorarioAtual
                    Else
                        ' With a real record, the new index is taken and base and hourly salary
                        ' become current plus change, rounded to two places. For example, a
                        ' current hourly 1500.00 plus a change of 52.30 gives 1552.30.
                        BitMudouIndice = True

                        DTOVenc_Func.Vencimentos_DadosFunc.Indice_Vencimento = pcAutoPadraoIndiceDTO._NovoIndice
                        DTOVenc_Func.Vencimentos_DadosFunc.Vencimentos_Base = GLOBAL_.UtilService.Arredonda(pcAutoPadraoIndiceDTO._VencimentoBaseAtual + pcAutoPadraoIndiceDTO._ValorAlteracaoParaVencimento, 2)
                        DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario = GLOBAL_.UtilService.Arredonda(pcAutoPadraoIndiceDTO._VencimentoHorarioAtual + pcAutoPadraoIndiceDTO._ValorAlteracaoParaVencimentoHorario, 2)
                    End If
                End If
            End If
        End If

        '20181010 PROGRESSAO CARREIRA -  VENCIMENTO BASE /// FIM

        ' * PASSO 3.1 Rubricas * 

        ' A. RUBRICAS PRINCIPAIS : VENCIMENTO BASE, REMUNERAÇÂO FERIAS , SUBSIDIO F E N + FALTAS + FALTAS INJUSTIFICADAS + RETROACTIVOS
        '        SE REQUER - INCREMENTO DC Mes

        Dim DicVencRubricaPrincipal As Dictionary(Of DTOVencRubricaPrincipal, List(Of DTOVencimentoAbono))
        ' The principal rubric must run first: the sick-leave recalculation, parental rubric,
        ' final abono adjustments and IRS-related steps all read Vencimento_RubricaPrincipal. For
        ' an inactive person the hourly salary is replaced by zero.
        DicVencRubricaPrincipal = CalculaRubrica_Principal(IDEscola, PKPessoal, BitIsDocente, Ano, Mes, IDVencimento, If(BitPessoaInactiva, 0, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario), DTOVenc_Func.Vencimentos_DadosFunc.Horario_Completo, list_Abonos, BitPessoaTemDescontoSS, FonteFinanc, EscolaMultiMoeda, IDCategoria, IDVencimentoOptional, DTOVenc_Func.Vencimentos_DadosFunc._NovoPostoTrabalho, TipoIRSPorDefeito, BitEstagiario, False)
        ' This pattern repeats for every rubric. Each key is copied into the DTO field and its
        ' list becomes the running list. With several keys the last one iterated wins; with none,
        ' the field is left unset and list_Abonos keeps its previous value.
        For Each dtokey As DTOVencRubricaPrincipal In DicVencRubricaPrincipal.Keys
            DTOVenc_Func.Vencimento_RubricaPrincipal = dtokey
            list_Abonos = DicVencRubricaPrincipal.Item(dtokey)
        Next

        ' B. SUBSÍDIO ALIMENTAÇÂO
        Dim DicVencSubsidioRef As Dictionary(Of DTOVencSubsidioRefeicao, List(Of DTOVencimentoAbono))
        ' Uses the working-day count and the processed flag. Its result can later be zeroed by the
        ' principal-rubric check for non-multi-currency schools.
        DicVencSubsidioRef = CalculaRubrica_SubRefeicao(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos, BitPessoaTemDescontoSS, CheckVencimentoJaProcessado, NumDiasUteisMes, EscolaMultiMoeda, IDVencimentoOptional, DTOVenc_Func.Vencimentos_DadosFunc._NovoPostoTrabalho, IDCategoria)
        For Each dtokey As DTOVencSubsidioRefeicao In DicVencSubsidioRef.Keys
            DTOVenc_Func.Vencimento_SubRefeicao = dtokey
            list_Abonos = DicVencSubsidioRef.Item(dtokey)
        Next

        ' C. SUBSIDIO DE FERIAS, NATAL E FINAL DE ANO
        Dim DicVencSFN As Dictionary(Of DTOVencSFN, List(Of DTOVencimentoAbono))

        ' Gets the loaded function data plus BitMudouIndice and the progression DTO, even when
        ' that DTO is Nothing, so holiday and Christmas values can account for an index change.
        DicVencSFN = CalculaRubrica_SFN(IDVencimento, PKPessoal, BitIsDocente, If(BitPessoaInactiva, 0, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario), Mes, Ano, NumDiasUteisMes, list_Abonos, DTOVenc_Func.Vencimentos_DadosFunc, BitMudouIndice, pcAutoPadraoIndiceDTO)


        For Each dtokey As DTOVencSFN In DicVencSFN.Keys
            DTOVenc_Func.Vencimento_SFN = dtokey
            list_Abonos = DicVencSFN.Item(dtokey)
        Next


        ' Set from the sick-leave result; it gates the recalculation block below.
        Dim BitTemDoenca As Boolean = False
        ' Sum of days across the three pay bands; it is forwarded to the work-accident and
        ' other-allowance rubrics.
        Dim NumDiasFaltaDoenca As Integer = 0
        Dim DicVencDoenca As Dictionary(Of DTOVencDoenca, List(Of DTOVencimentoAbono))

        DicVencDoenca = CalculaRubrica_Doenca(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Semanal, list_Abonos, BitPessoaTemDescontoESol, EscolaMultiMoeda, IDVencimentoOptional)


        For Each dtokey As DTOVencDoenca In DicVencDoenca.Keys

            Dim DTOVencDoenca_ As DTOVencDoenca = dtokey

            If Not DTOVencDoenca_ Is Nothing Then
                ' True when any of the three bands has days. For example, 3 days at 90% and none
                ' elsewhere gives True and a total of 3.
                BitTemDoenca = ((DTOVencDoenca_.Dias_ZeroPerc <> 0) Or (DTOVencDoenca_.Dias_90Perc <> 0) Or (DTOVencDoenca_.Dias_100Perc <> 0))
            End If

            DTOVenc_Func.Vencimento_Doenca = DTOVencDoenca_
            NumDiasFaltaDoenca = DTOVencDoenca_.Dias_ZeroPerc + DTOVencDoenca_.Dias_90Perc + DTOVencDoenca_.Dias_100Perc
            list_Abonos = DicVencDoenca.Item(dtokey)

        Next


        '********************************** BLOCO DE CALCULO FALTAS DOENCA *************************


        If IDVencimento = 0 AndAlso BitTemDoenca Then

            ' The recalculation runs only for a new record with sick days. Links 5, 6, 7 and 12
            ' fall into the empty case and are left unchanged.
            Select Case DTOVenc_Func.Vencimentos_DadosFunc.FK_Vinculo
                Case 5, 6, 7, 12

                Case Else

                    ' Runs after the sick-leave loop so it sees both the sick-leave summary and
                    ' the principal rubric. It receives those objects and the running list, so any
                    ' change it makes to them is what every later rubric reads.
                    objUtilVencFaltas.CalculaValorProcessarVencBaseComFaltasDoenca(Ano, Mes, BitPessoaTemDescontoSS, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Semanal, DTOVenc_Func.Vencimento_RubricaPrincipal.Vencimento_Base, DTOVenc_Func.Vencimento_RubricaPrincipal.Total_TipoFaltas, DTOVenc_Func.Vencimento_RubricaPrincipal.Total_Retroactivos, DTOVenc_Func.Vencimento_Doenca, DTOVenc_Func.Vencimento_RubricaPrincipal, list_Abonos, False)

            End Select

        End If




        ' D. SUBSIDIO FAMILIAR
        ' baseia-se nos dias uteis do mes
        Dim DicVencSubsidioFamiliar As Dictionary(Of DTOVencSubsidioFamiliar, List(Of DTOVencimentoAbono))
        ' Family subsidy receives the processed flag so it can act differently on an already
        ' processed month.
        DicVencSubsidioFamiliar = CalculaRubrica_SubFamiliar(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, CheckVencimentoJaProcessado, list_Abonos)
        For Each dtokey As DTOVencSubsidioFamiliar In DicVencSubsidioFamiliar.Keys
            DTOVenc_Func.Vencimento_SubFamiliar = dtokey
            list_Abonos = DicVencSubsidioFamiliar.Item(dtokey)
        Next



        ' E(F). HORAS EXTRAORDINÀRIAS 
        Dim DicVencHorasExtra As Dictionary(Of DTOVencHoraExtraordinaria, List(Of DTOVencimentoAbono))
        ' Overtime gets weekly hours, full-time hours, hourly salary and the first-cycle flag,
        ' which no other rubric receives.
        DicVencHorasExtra = CalculaRubrica_HorasExtra(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, list_Abonos, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Semanal, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Completo, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, BitIsDoc1Ciclo)
        For Each dtokey As DTOVencHoraExtraordinaria In DicVencHorasExtra.Keys
            DTOVenc_Func.Vencimento_HorasExtra = dtokey
            list_Abonos = DicVencHorasExtra.Item(dtokey)
        Next

        ' G. ABONO DE FALHAS (clicar diversos meses = acontece) --- NÂO SE APLICA A DOCENTES POR ENQUANTO.

        'INTRODUÇÃO DO 23 PARENTALIDADE PASSOU A SER NECESSARIO, DESMARCAR (NECESSITA-SE CHECK DE PARENTALIDADE COMPLETO)
        If Not BitIsDocente Then
            ' Shortfall allowance applies to non-teachers only, and it is called with its final
            ' flag False.
            Dim DicVencAbonoFalhas As Dictionary(Of DTOVencAbonoFalhas, List(Of DTOVencimentoAbono)) = CalculaRubrica_AbonoFalhas(IDEscola, IDVencimento, PKPessoal, Ano, Mes, list_Abonos, False)
            For Each dtokey As DTOVencAbonoFalhas In DicVencAbonoFalhas.Keys
                DTOVenc_Func.Vencimento_AbonoFalhas = dtokey
                list_Abonos = DicVencAbonoFalhas.Item(dtokey)
            Next
        End If

        'NOCTURNOS
        If Not BitIsDocente Then
            ' Night work is non-teachers only. Unlike most rubrics, it is based on
            ' Vencimentos_Base rather than the hourly salary.
            Dim DicVencTrabNocturnos As Dictionary(Of DTOVencTrabalhoNocturno, List(Of DTOVencimentoAbono))
            DicVencTrabNocturnos = CalculaRubrica_TrabalhoNocturno(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, DTOVenc_Func.Vencimentos_DadosFunc.Vencimentos_Base, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Completo, list_Abonos)
            For Each dtokey As DTOVencTrabalhoNocturno In DicVencTrabNocturnos.Keys
                DTOVenc_Func.Vencimento_TrabalhoNoct = dtokey
                list_Abonos = DicVencTrabNocturnos.Item(dtokey)
            Next
        End If

        'H. HONORARIOS CESSAÇÃO DE FUNÇÕES
        Dim DicVencCessacaoFunc As Dictionary(Of DTOVencCessacaoFuncoes, List(Of DTOVencimentoAbono))
        ' Receives the Pessoa record loaded above along with the hourly salary.
        DicVencCessacaoFunc = CalculaRubrica_CessacaoFuncoes(IDEscola, IDVencimento, PKPessoal, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, BitIsDocente, Ano, Mes, Pessoa, list_Abonos)
        For Each dtokey As DTOVencCessacaoFuncoes In DicVencCessacaoFunc.Keys
            DTOVenc_Func.Vencimento_CessacaoFunc = dtokey
            list_Abonos = DicVencCessacaoFunc.Item(dtokey)
        Next

        ' I. BOLSA ESTUDO NIVEL 0
        Dim DicVencBolsaEstudo As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        ' First of two study-grant calls: the flag is False and the amount is zero here. The
        ' second call, further down, passes True.
        DicVencBolsaEstudo = CalculaRubrica_BolsaEstudo(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos, False, 0)
        For Each dtokey As DTOVencAbonoSimples In DicVencBolsaEstudo.Keys
            DTOVenc_Func.Vencimento_BolsaEstudo = dtokey
            list_Abonos = DicVencBolsaEstudo.Item(dtokey)
        Next

        ' J. PREST FAMILIARES
        Dim DicVencPrestFamiliares As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        ' Family benefits, other pensions and performance bonus apply to all staff and follow the
        ' same pattern.
        DicVencPrestFamiliares = CalculaRubrica_PrestacoesFamiliares(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos)
        For Each dtokey As DTOVencAbonoSimples In DicVencPrestFamiliares.Keys
            DTOVenc_Func.Vencimento_PrestFamiliares = dtokey
            list_Abonos = DicVencPrestFamiliares.Item(dtokey)
        Next

        'K. OUTRAS PENSOES
        Dim DicVencOutrasPensoes As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        DicVencOutrasPensoes = CalculaRubrica_OutrasPensoes(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos)
        For Each dtokey As DTOVencAbonoSimples In DicVencOutrasPensoes.Keys
            DTOVenc_Func.Vencimento_OutrasPensoes = dtokey
            list_Abonos = DicVencOutrasPensoes.Item(dtokey)
        Next

        'L. PRÉMIO DESEMPENHO
        Dim DicVencPremioDesemp As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        ' Performance bonus needs no funding source, unlike the calls just above.
        DicVencPremioDesemp = CalculaRubrica_PremioDesempenho(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, list_Abonos)
        For Each dtokey As DTOVencAbonoSimples In DicVencPremioDesemp.Keys
            DTOVenc_Func.Vencimento_PremioDesemp = dtokey
            list_Abonos = DicVencPremioDesemp.Item(dtokey)
        Next

        'M. VECTIMENTOS GRATIFICACOES
        If BitIsDocente Then
            ' Teachers' bonuses run for years before 2025, or for months 1 to 6 of 2025. A
            ' multi-currency school bypasses that limit. For example, Ano 2025 and Mes 7 at a
            ' non-multi-currency school skip the call.
            Dim BitFuncionaNovaRubGratif As Boolean = False
            If Ano < 2025 Then
                BitFuncionaNovaRubGratif = True
            ElseIf Ano = 2025 Then
                If Mes < 7 Then
                    BitFuncionaNovaRubGratif = True
                End If
            End If

            If BitFuncionaNovaRubGratif OrElse EscolaMultiMoeda Then
                Dim DicVencGratificacoes As Dictionary(Of DTOVencGratificacaoSuplemento, List(Of DTOVencimentoAbono))
                DicVencGratificacoes = CalculaRubrica_Gratificacoes(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, list_Abonos, CheckVencimentoJaProcessado)
                For Each dtokey As DTOVencGratificacaoSuplemento In DicVencGratificacoes.Keys
                    DTOVenc_Func.Vencimento_Gratificacao = dtokey
                    list_Abonos = DicVencGratificacoes.Item(dtokey)
                Next
            End If
        End If

        'M. VECTIMENTOS SUPLEMENTOS
        If BitIsDocente Then
            Dim DicVencSuplementos As Dictionary(Of DTOVencGratificacaoSuplemento, List(Of DTOVencimentoAbono))
            ' The four CalculaRubrica_Suplementos calls differ only in the last three flags. All
            ' False gives supplements; the first True gives extraordinary support; the second True
            ' gives remuneration increases; the third True gives the supervising-teacher increase.
            ' Each result goes to its own DTO field.
            DicVencSuplementos = CalculaRubrica_Suplementos(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, list_Abonos, CheckVencimentoJaProcessado, False, False, False)
            For Each dtokey As DTOVencGratificacaoSuplemento In DicVencSuplementos.Keys
                DTOVenc_Func.Vencimento_Suplemento = dtokey
                list_Abonos = DicVencSuplementos.Item(dtokey)
            Next
        End If

        'M. VECTIMENTOS APOIO EXTRAORDINARIO
        If BitIsDocente Then
            Dim DicVencApoio As Dictionary(Of DTOVencGratificacaoSuplemento, List(Of DTOVencimentoAbono))
            ' Extraordinary support uses flags True, False, False.
            DicVencApoio = CalculaRubrica_Suplementos(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, list_Abonos, CheckVencimentoJaProcessado, True, False, False)
            For Each dtokey As DTOVencGratificacaoSuplemento In DicVencApoio.Keys
                DTOVenc_Func._VencimentoApoioExtraord = dtokey
                list_Abonos = DicVencApoio.Item(dtokey)
            Next
        End If

        'M. VECTIMENTOS acrescimos rem 000 sem ID MANUAL- afetacoes
        If BitIsDocente Then
            Dim DicVencAcres As Dictionary(Of DTOVencGratificacaoSuplemento, List(Of DTOVencimentoAbono))
            ' Remuneration increases use flags False, True, False.
            DicVencAcres = CalculaRubrica_Suplementos(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, list_Abonos, CheckVencimentoJaProcessado, False, True, False)
            For Each dtokey As DTOVencGratificacaoSuplemento In DicVencAcres.Keys
                DTOVenc_Func._VencimentoAcrescRemun = dtokey
                list_Abonos = DicVencAcres.Item(dtokey)
            Next
        End If

        'M. VECTIMENTOS Acresc Remun Por Prof Orient
        If BitIsDocente Then
            Dim DicVencAcresOrient As Dictionary(Of DTOVencGratificacaoSuplemento, List(Of DTOVencimentoAbono))
            ' Supervising-teacher increase uses flags False, False, True.
            DicVencAcresOrient = CalculaRubrica_Suplementos(IDEscola, IDVencimento, PKPessoal, Ano, Mes, FonteFinanc, list_Abonos, CheckVencimentoJaProcessado, False, False, True)
            For Each dtokey As DTOVencGratificacaoSuplemento In DicVencAcresOrient.Keys
                DTOVenc_Func._VencAcrescRemunProfOrient = dtokey
                list_Abonos = DicVencAcresOrient.Item(dtokey)
            Next
        End If

        'N. BOLSA ESTUDO NIVEL NEGATIVO ( ANTIGO Docente )
        Dim DicVencBolsaEstag As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        ' Second study-grant call, with the flag True. The hourly salary is passed only for
        ' interns; everyone else passes zero.
        DicVencBolsaEstag = CalculaRubrica_BolsaEstudo(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos, True, If(BitEstagiario, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, 0))
        For Each dtokey As DTOVencAbonoSimples In DicVencBolsaEstag.Keys
            DTOVenc_Func._VencimentoBolsaEstagio = dtokey
            list_Abonos = DicVencBolsaEstag.Item(dtokey)
        Next

        ' CALCULADO POSTERIORMTE

        'olha para vencimento e procura faltas e verifica retroativo

        ' B1. PARENTALIDADE / // DEPOIS DE RUBRICA PRINCIPAL -- 3 VERIFICACOES
        Dim BitHasParentalidadeDiasMarcados As Boolean = False

        ' The parental base starts from the hourly salary. When progression was applied, the
        ' change is subtracted to return to the pre-progression value: for example 1552.30 − 52.30
        ' = 1500.00.
        Dim ValorVencBasePrnt As Double = DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario

        If BitMudouIndice AndAlso Not pcAutoPadraoIndiceDTO Is Nothing Then
            ValorVencBasePrnt = UtilService.Arredonda(ValorVencBasePrnt - pcAutoPadraoIndiceDTO._ValorAlteracaoParaVencimentoHorario, 2)
        End If

        Dim DicVencParental As Dictionary(Of DTOVencParentalidade, List(Of DTOVencimentoAbono))
        ' Must follow the principal and sick-leave rubrics, since both summaries are passed in. It
        ' uses the ESol flag rather than the social-security flag.
        DicVencParental = CalculaRubrica_Parentalidade(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, ValorVencBasePrnt, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Completo, list_Abonos, BitPessoaTemDescontoESol, DTOVenc_Func.Vencimento_RubricaPrincipal, DTOVenc_Func.Vencimento_Doenca, CheckVencimentoJaProcessado, EscolaMultiMoeda, IDVencimentoOptional)


        For Each dtokey As DTOVencParentalidade In DicVencParental.Keys
            DTOVenc_Func.Vencimento_Parentalidade = dtokey
            list_Abonos = DicVencParental.Item(dtokey)
            ' Taken from the last key. It is later forwarded to the progression update.
            BitHasParentalidadeDiasMarcados = (dtokey.Total_Dias > 0)
        Next


        ' B2. ACIDENTES TRABALHO 

        'OLHA PARA DIAS FALTAS  E SE TEM DECLARACAO ACIDENTE TRABALHO PARA A PESSOA MAIS PROXIMAO DATA CALCULO MENOR
        'SE RETROACTIVO RECOLHER INFO TRAS...
        Dim DicVencAcidentes As Dictionary(Of DTOVencAcidenteTrabalho, List(Of DTOVencimentoAbono))
        ' Receives the summed sick-leave days computed above.
        DicVencAcidentes = CalculaRubrica_AcidentesServico(IDEscola, IDVencimento, BitIsDocente, PKPessoal, Ano, Mes, DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario, DTOVenc_Func.Vencimentos_DadosFunc.Horario_Completo, list_Abonos, NumDiasFaltaDoenca, IDVencimentoOptional)


        For Each dtokey As DTOVencAcidenteTrabalho In DicVencAcidentes.Keys
            DTOVenc_Func.Vencimento_Acidentes = dtokey
            list_Abonos = DicVencAcidentes.Item(dtokey)
        Next

        ' H. OUTROS ABONOS - GRUPOS COMUNS DEPOIS de todas as rubricas - não faz sentido - processo fatura (JUNTA ABONOS CESSACAO FUNC E O RESTO)
        Dim DicVencOutrosAbonos As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        '2013 01 -- 2017 09
        DicVencOutrosAbonos = CalculaRubrica_OutrosAbonos(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos, NumDiasFaltaDoenca, IDVencimentoOptional, DTOVenc_Func)


        For Each dtokey As DTOVencAbonoSimples In DicVencOutrosAbonos.Keys
            DTOVenc_Func.Vencimento_OutrosAbonos = dtokey
            list_Abonos = DicVencOutrosAbonos.Item(dtokey)
        Next


        '2017 09
        Dim DicAbonosExames As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        ' The exam allowances write the same Vencimento_OutrosAbonos field. When this call returns
        ' a key, its object replaces the one set by the previous call.
        DicAbonosExames = CalculaRubrica_OutrosAbonosExames(IDEscola, IDVencimento, PKPessoal, BitIsDocente, Ano, Mes, FonteFinanc, list_Abonos)
        For Each dtokey As DTOVencAbonoSimples In DicAbonosExames.Keys
            DTOVenc_Func.Vencimento_OutrosAbonos = dtokey
            list_Abonos = DicAbonosExames.Item(dtokey)
        Next
        ' J. SUBSIDIO DESEMPREGO -- DEPOIS de todas as rubricas principais +- (CALCULO VENCIMENTO) -- x 65%
        If BitIsDocente Then
            Dim DicVencAbonoSimples As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            ' Teachers only, placed after the main rubrics because it works from the running list
            ' rather than from a salary value.
            DicVencAbonoSimples = CalculaRubrica_SubsidioDesemprego(IDEscola, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencAbonoSimples.Keys
                DTOVenc_Func._VencimentoSubDesemprego = dtokey
                list_Abonos = DicVencAbonoSimples.Item(dtokey)
            Next
        End If

        'K. AJUDAS DE CUSTO
        If Ano >= 2017 Then
                ' Travel allowances apply to all staff from 2017 onward; the exam variant below is
                ' limited to teachers.
                Dim DicVencAbonoSimples2 As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
                DicVencAbonoSimples2 = CalculaRubrica_AjudasCusto(IDEscola, IDVencimento, BitIsDocente, list_Abonos, False, Ano, Mes, PKPessoal, FonteFinanc)
                For Each dtokey As DTOVencAbonoSimples In DicVencAbonoSimples2.Keys
                    DTOVenc_Func._VencimentoAjudasCusto = dtokey
                    list_Abonos = DicVencAbonoSimples2.Item(dtokey)
                Next
        End If

        If BitIsDocente AndAlso Ano >= 2017 Then

            Dim DicVencAjudasCustoExames As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            ' Unlike the general travel call, this one receives neither period nor person; it
            ' works from the school, record, teacher flag and running list.
            DicVencAjudasCustoExames = CalculaRubrica_AjudasCustoExames(IDEscola, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencAjudasCustoExames.Keys
                DTOVenc_Func._VencimentoAjudasCustoExames = dtokey
                list_Abonos = DicVencAjudasCustoExames.Item(dtokey)
            Next


        End If

        If EscolaMultiMoeda Then

            'old excluido pois é agora uma lista Residência Habitual / trabalho
            Dim DicVencSubResidencia As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            ' Multi-currency schools get six extra rubrics, in order: residence, shift, schedule
            ' exemption, representation, governing bodies and technical collaboration. Each uses a
            ' fresh VencimentosServiceNew.
            DicVencSubResidencia = New VencimentosServiceNew().CalculaRubrica_SubsidioResidencia(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencSubResidencia.Keys
                DTOVenc_Func._VencimentoSubResidencia = dtokey
                list_Abonos = DicVencSubResidencia.Item(dtokey)
            Next

            Dim DicVencSubTurno As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            DicVencSubTurno = New VencimentosServiceNew().CalculaRubrica_SubsidioTurno(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencSubTurno.Keys
                DTOVenc_Func._VencimentoSubTurno = dtokey
                list_Abonos = DicVencSubTurno.Item(dtokey)
            Next

            Dim DicVencSubIsencaoHorario As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            DicVencSubIsencaoHorario = New VencimentosServiceNew().CalculaRubrica_SubsidioIsencaoHorario(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencSubIsencaoHorario.Keys
                DTOVenc_Func._VencimentoSubIsencaoHor = dtokey
                list_Abonos = DicVencSubIsencaoHorario.Item(dtokey)
            Next

            Dim DicVencSubRepresentacao As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            DicVencSubRepresentacao = New VencimentosServiceNew().CalculaRubrica_SubsidioRepresentacao(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencSubRepresentacao.Keys
                DTOVenc_Func._VencimentoSubRepresentacao = dtokey
                list_Abonos = DicVencSubRepresentacao.Item(dtokey)
            Next


            'corrigido abril 2018
            Dim BaseCalculoOrgãoSocial As Double = 0

            ' Only categories 51 and 52 get the hourly salary as their governing-body base; every
            ' other category passes zero.
            If {51, 52}.Contains(IDCategoria) Then
                BaseCalculoOrgãoSocial = DTOVenc_Func.Vencimentos_DadosFunc.Vencimento_Horario
            End If


            Dim DicVencOrgaoSocial As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            DicVencOrgaoSocial = New VencimentosServiceNew().CalculaRubrica_OrgaosSociais(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos, BaseCalculoOrgãoSocial)
            For Each dtokey As DTOVencAbonoSimples In DicVencOrgaoSocial.Keys
                DTOVenc_Func._VencimentoOrgaoSocial = dtokey
                list_Abonos = DicVencOrgaoSocial.Item(dtokey)
            Next

            Dim DicVencColabTec As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
            DicVencColabTec = New VencimentosServiceNew().CalculaRubrica_ColaboracaoTecnica(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, IDVencimento, BitIsDocente, list_Abonos)
            For Each dtokey As DTOVencAbonoSimples In DicVencColabTec.Keys
                DTOVenc_Func._VencimentoColaboracaoTecnica = dtokey
                list_Abonos = DicVencColabTec.Item(dtokey)
            Next

        End If

        ' * PASSO 5 Transferir para o Prgcd
        ' ... tenho um objeto com todos os valores de vencimentos para cada Pessoal / Mes_Ano - logo posso juntar naquela ordem.


        '20190705 ABONO ATUALIZ PARA CASO DE FT SEM TER ABONO SIMPLES MAS SÓ ABONO GRUPO
        If IDVencimento = 0 Then

            ' New records only. The first type-1 line that is not retroactive and not zero is set
            ' to Valor_Processar plus Total_Retroactivos, rounded. For example, 1200.10 + 35.40
            ' gives 1235.50. Later matching lines are left unchanged.
            For Each DTOAbonoPrincipal As DTOVencimentoAbono In list_Abonos
                If DTOAbonoPrincipal.Tipo_Abono = 1 And Not DTOAbonoPrincipal.Abono_Retroactivo And DTOAbonoPrincipal.Valor_Abono <> 0 Then
                    DTOAbonoPrincipal.Valor_Abono = GLOBAL_.UtilService.Arredonda(DTOVenc_Func.Vencimento_RubricaPrincipal.Valor_Processar + DTOVenc_Func.Vencimento_RubricaPrincipal.Total_Retroactivos, 2)
                    Exit For
                End If
            Next

            If Not EscolaMultiMoeda Then
                For Each DTOAbonoX As DTOVencimentoAbono In list_Abonos
                    ' Only the first non-retroactive line classified as principal rubric is
                    ' examined, because the loop ends at the final Exit For either way. A nonzero
                    ' value leaves everything unchanged.
                    If UtlVencSrv.CheckAbono_RubricaPrincipal(DTOAbonoX.Classificacao_Economica) And Not DTOAbonoX.Abono_Retroactivo Then

                        If DTOAbonoX.Valor_Abono = 0 Then
                            'RUBRICA PRINCIPAL SEM ABONO SIMPLES - ASSUME VALOR FOLHA TOTAL -- RUBRICA PRINCIPAL MAIS SUBSI ALIM

                            'NOVA VERIFICAÇAO !!!! PAGADO VIA ABONO_FATURAÇAO (PAGO ANT 24 12)
                            If list_Abonos.Exists(Function(x) x.Tipo_Abono = 34) Then
                                ' A positive type-34 line leaves the outer loop at once, so the
                                ' meal subsidy is kept.
                                If list_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = 34).Valor_Abono > 0 Then
                                    Exit For
                                End If
                            End If

                            ' Otherwise the first meal-subsidy line and the summary's
                            ' days-minus-absences value are both zeroed, keeping list and summary
                            ' consistent.
                            For Each DTOAbonoX2 As DTOVencimentoAbono In list_Abonos
                                If UtlVencSrv.CheckAbono_SubRefeicao(DTOAbonoX2.Classificacao_Economica) Then
                                    DTOAbonoX2.Valor_Abono = 0 'REPOE REMOCAO RUBRICA COM SUPLEMENTO REMUNERAÇÔES ACESSÔRIAS
                                    DTOVenc_Func.Vencimento_SubRefeicao.ValorDias_MenosFaltas = 0
                                    Exit For
                                End If
                            Next
                        End If

                        Exit For
                    End If
                Next
            End If

            '2016 IDENTIFICAÇÃO MES JA PAGO NÂO GERAR RETROACTIVO
            ' FEITO NO TRABALHO A MÂO - IDENTIFICAR

            'ALTERAÇÃO (20140828 - FECHO VERSÂO) SUGERIDO EVITAR A RETROAATIVIDADE DE FERIAS DE 2013/09 PARA 2013/11 ( MAIS JA PAGO NO MES PASSADO)
            'Solução dada - soma valor do ferias e apresenta descrito somente no resumo, RT é considerado 
            'Não é possível marcar se JÂ FOI PAGO RETROACTIVO e fica a margem do sistema

            If Ano = 2013 Then
                ' A correction for one hard-coded year and month. Link 4 is skipped by the empty
                ' branch.
                If Mes = 11 Then

                    If DTOVenc_Func.Vencimentos_DadosFunc.FK_Vinculo = 4 Then
                    ElseIf DTOVenc_Func.Vencimento_SFN._FeriasJAPagas <> 0 Then

                        ' Already-paid holiday pay is removed only when this rate comes back as
                        ' zero.
                        Dim VRat As Double = DaTaxaReducaoVencimento(Ano, Mes, list_Abonos, DTOVenc_Func.Vencimento_RubricaPrincipal, DTOVenc_Func.Vencimento_SFN, DTOVenc_Func.Vencimento_Doenca, DTOVenc_Func.Vencimento_CessacaoFunc, True)
                        'Classificacao_Economica 
                        If VRat = 0 Then
                            ' Both the holiday total and the matching allowance line drop by the
                            ' paid amount, rounded to two places. For example, a Total_F of 900.00
                            ' with 300.00 already paid becomes 600.00.
                            DTOVenc_Func.Vencimento_SFN.Total_F = Math.Round(DTOVenc_Func.Vencimento_SFN.Total_F - DTOVenc_Func.Vencimento_SFN._FeriasJAPagas, 2)

                            ' Takes the first non-retroactive type-3 line. ElementAtOrDefault
                            ' yields Nothing when there is none, which the next test guards
                            ' against.
                            Dim retroList = list_Abonos.Where(Function(x) (x.Tipo_Abono = 3 And Not x.Abono_Retroactivo)).ElementAtOrDefault(0)
                            If Not retroList Is Nothing Then
                                retroList.Valor_Abono = (Math.Round(retroList.Valor_Abono - DTOVenc_Func.Vencimento_SFN._FeriasJAPagas, 2))
                            End If

                        End If
                    End If
                End If
            End If
        End If


        ' * PASSO D Guardar Acção Mensal NET V2

        ' 0. GRAVA VENCIMENTOS_DADOSFUNC PK'S - ALREADY COMMIT - OK

        ' 1. GRAVA AS RUBRICAS PRINCIPAIS - INSERT OR UPDATE - OK


        If IDVencimento = 0 Then ' SE É NOVO VENCIMENTO 

            ' Progression values are written back only for new records whose index changed. A
            ' person without a link passes 0.
            If BitMudouIndice AndAlso Not pcAutoPadraoIndiceDTO Is Nothing Then

                Dim pcNewServ As New VencimentosServiceNew()

                ' The parental-days flag and the social-security flag go along, so the update can
                ' account for both.
                pcNewServ.UpdateValoresProgressaoCarreiraVencimento(PKPessoal, Ano, Mes, BitIsDocente, If(Pessoa.VinculoHasValue, Pessoa.Vinculo, 0), pcAutoPadraoIndiceDTO, DTOVenc_Func, list_Abonos, BitHasParentalidadeDiasMarcados, BitPessoaTemDescontoSS)

            End If
        End If


        '70. depois da geraçao do vencimento e do recalculo IRS e respetivo ajuste IRS agora sim fazer correçoes faltas

        If IDVencimento = 0 AndAlso Ano >= 2019 Then
            'ADICAO e correção CENTAVOS REMUNERAÇÔES ACESSÓRIAS e corrigir faltas por 0 // ANO 2019 09 01

            Dim UTLVENCNEWSERV As New UtilVencimentosNew

            ' From 2019 onward, for new records, this adjustment runs after the progression
            ' write-back and before the allowance list is copied to the DTO.
            UTLVENCNEWSERV.Check_Gratificacoes_Suplementos_AcresRemun_Faltas(DTOVenc_Func, BitIsDocente, Ano, Mes, list_Abonos)

        End If

        'AJUSTES TABELA SALARIAL 2020 02  " O ficheiro/software tem que contemplar a possibilidade de somar ao valor da faltas o valor dos retroativos, mas quando o vencimento for analizado no prcd a mesma deve colocar por abono retroativo."

        If IDVencimento = 0 Then
            ' Salary-table update for continental schools in one hard-coded year and month, new
            ' records only. It receives the default IRS type read at the start.
            If EscolaContinente AndAlso Ano = 2025 AndAlso Mes = 2 Then

                Dim VencimentosServiceNew2 As New VencimentosServiceNew2

                VencimentosServiceNew2.UpdateVencimento_AtualizacaoTabelaSalarial(Ano, Mes, 1, 1, DTOVenc_Func, PKPessoal, TipoIRSPorDefeito, list_Abonos, BitPessoaTemDescontoSS)

            End If
        End If

        ' ATUALIZA LISTA ABONOS ENVIO PARA DESCONTOS - FINAL ABONOS FEITO + CALCULOS ABONOS FEITO ()


        DTOVenc_Func.Vencimentos_Abonos = list_Abonos

        ' * PASSO D Guardar Descontos  * 
        DTOVenc_Func.Vencimentos_Descontos = DaVencimento_VencDescontos(IDEscola, IDVencimento, PKPessoal, Ano, Mes, DTOVenc_Func.Vencimentos_Abonos, DTOVenc_Func, LogUtilizadorIP, BitIsDocente, EscolaMultiMoeda, IDVencimentoOptional, DataRefDescSS)


        ' SOMATORIO TOTAIS - ABONOS DESCONT E TOTAL
        If DTOVenc_Func.Vencimentos_DadosFunc.PK_Vencimento = 0 Then 'NAO CALCULA TOTAIS CARGA USER
            ' Deductions are computed from Vencimentos_Abonos just above, so every allowance
            ' change must happen before that assignment. Totals are summed only when the loaded
            ' PK_Vencimento is zero; a stored record keeps its loaded totals.
            Dim _Totalabonos As Double = 0, _TotalDescontos As Double = 0, _TotRec As Double = 0

            For Each DTOAbono As DTOVencimentoAbono In DTOVenc_Func.Vencimentos_Abonos
                _Totalabonos += DTOAbono.Valor_Abono
            Next
            For Each DTODesconto As DTOVencimentoDesconto In DTOVenc_Func.Vencimentos_Descontos
                _TotalDescontos += DTODesconto.Valor_Desconto
            Next

            DTOVenc_Func.Vencimentos_DadosFunc.Total_Abonos = UtilService.Arredonda(_Totalabonos, 2)
            DTOVenc_Func.Vencimentos_DadosFunc.Total_Descontos = UtilService.Arredonda(_TotalDescontos, 2)
            ' Each total is rounded before the subtraction. For example, allowances 1000.004
            ' become 1000.00 and deductions 200.006 become 200.01, leaving 799.99 to receive.
            DTOVenc_Func.Vencimentos_DadosFunc.Total_Receber = UtilService.Arredonda(UtilService.Arredonda(_Totalabonos, 2) - UtilService.Arredonda(_TotalDescontos, 2), 2)

        End If

        If IDVencimento = 0 Then
            ' Absences are written into the observations first. The period's general observations
            ' are then placed in front, separated by a newline, or replace the observations when
            ' those are blank.
            objUtilVencFaltas.ColocaFaltasNasObservacoes(DTOVenc_Func, EscolaMultiMoeda, BitIsDocente)

            Dim vencserv As New UtilVencimentosNew

            Dim obsgerais As String = vencserv.GetObsGeraisVencimentos(Ano, Mes)
            If Trim(obsgerais) <> "" Then
                Dim obsTotal As String = ""
                If Trim(DTOVenc_Func.Vencimentos_DadosFunc.Observacoes_Vencimento) = "" Then
                    obsTotal = obsgerais
                Else
                    obsTotal = obsgerais + vbNewLine + DTOVenc_Func.Vencimentos_DadosFunc.Observacoes_Vencimento
                End If
                DTOVenc_Func.Vencimentos_DadosFunc.Observacoes_Vencimento = obsTotal
            End If

        End If


        Return DTOVenc_Func

    End Function

End Class
End Namespace
