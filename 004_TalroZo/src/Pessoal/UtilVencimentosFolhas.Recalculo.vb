Imports CrystalDecisions.Shared
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace Pessoal
Partial Public Class UtilVencimentosFolhas


    

    ''' <summary>
    ''' Rebuilds one school's payroll sheets for a month, then the CGA, SS, ADSE, requisition,
    ''' guide, bank and IRS outputs from them. CGA, the SS rounding corrections and the guides run
    ''' only when FFRecalc is FF 111, even when LFFParaRecalculo is supplied.
    ''' </summary>
    Public Sub RecalculaFolhasVencimentos(IDEscola As Integer, Ano As Integer, Mes As Integer, FFRecalc As Integer, VerificaExportacao As Boolean, EscolaContinente As Boolean, TratarDiasHorarioIncompleto As Boolean, Utilizador As String, ByVal LFFParaRecalculo As List(Of Integer), NIFEscola As String)

        'Verificar se já foi Criada Guia para o Mês Regular de Vencimentos a DESCONTAR
        'Se sim, APAGA-LA
        'Chamar Criar Guia Vencimento

        Dim LFF As New List(Of Integer)
        Dim uvService As New UtilVencimentosService
        
        'Determinar qual/quais fonte(s) de financiamento que vamos recalcular: Todas ou FF Escolhida
        If LFFParaRecalculo.Count > 0 Then
            ' LFF refers to the caller's list itself, not a copy. A non-empty list overrides
            ' FFRecalc entirely.
            LFF = LFFParaRecalculo
        Else
            ' Choosing FF 111 means recalculating all three sources: 111, 123 and 242. Any other
            ' value recalculates just that source.
            If FFRecalc = FFService.GetFF_111(Ano, "") Then
                LFF.Add(FFService.GetFF_111(Ano, ""))
                LFF.Add(FFService.GetFF_123(Ano, Mes, ""))
                LFF.Add(UtilVencimentosService.GetFF242(Ano))
            Else
                LFF.Add(FFRecalc)
            End If
        End If

        'Remover possíveis Vencimentos duplicados para o mesmo Trabalhador
        'Pode dar-se o caso de numa dada Escola, um Trabalhador possuir vários contratos a Tempo Parcial,
        'e a fórmula para o cálculo das horas por dia, não funcionava quando dois contratos começavam e acabavam na mesma data
        'Pelo que em Conclusão devido ao facto de Trabalhar várias vezes na mesma Escola Gerava-se folhas de Vencimentos duplicados
        Dim ValidadorVencService As New ValidadorVencService
        Dim auxiliosservice As New AuxiliosService
        Dim LPessoaisDuplicados As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc) = ValidadorVencService.Check_VencimentosDuplicados(IDEscola, Ano, Mes)
        If LPessoaisDuplicados.Count > 0 Then
            Dim LProcessados As New List(Of Integer)

            For Each VD In LPessoaisDuplicados
                ' A worker can appear several times in the duplicates list. LProcessados ensures
                ' DeleteVencimentosDuplicados runs once per PK_Pessoal.
                If Not LProcessados.Contains(VD.PK_Pessoal) Then
                    auxiliosservice.DeleteVencimentosDuplicados(IDEscola, VD.PK_Pessoal, Ano, Mes)
                End If
                LProcessados.Add(VD.PK_Pessoal)
            Next
        End If

        '--------------------------------------------------------------
        'RECALCULO de todas as Folhas de Vencimentos selecionadas
        '1- Obter a FolhaVencimentos Original
        '2- Apagar as Folhas de Vencimentos
        '3- Atualizar Folha de Vencimentos
        '4- Gravar Folha de Vencimentos
        '--------------------------------------------------------------


        For F = 0 To LFF.Count - 1

            ' Every selected source's sheet is deleted here before any sheet is regenerated in the
            ' next loop.
            Dim IDFF As Integer = LFF(F)

            'Obter as Folhas de Vencimentos Original
            Dim DTOFV As DTOFolhaVencimentos = DaDadosFolhaVencimentos(IDEscola, Ano, Mes, IDFF, EscolaContinente, False, TratarDiasHorarioIncompleto, True, NIFEscola)

            'Apagar as Folhas de Vencimentos Original
            ApagaFolhaVencimentos(DTOFV.PK_FolhaVencimentos, Utilizador, "APAGOU (Recalcular)")

        Next

        For F = 0 To LFF.Count - 1

            Dim IDFF As Integer = LFF(F)

            'Gerar de novo as Folhas de Vencimentos com base no TabelaRubricas Online e Gravar
            Dim DTOFV As DTOFolhaVencimentos = Nothing
            DTOFV = CalculaFolhaVencimentos(IDEscola, Ano, Mes, IDFF, EscolaContinente, TratarDiasHorarioIncompleto, True, NIFEscola)

            'Gravar Folhas Vencimentos Originais Recalculadas
            'Iniciar Gravação Nova Folha de Vencimentos
            If DTOFV.FolhaVenc_Descricao.Count > 0 Then
                ' The user name is cut to its first 50 characters. Shorter names pass unchanged.
                GravaFolhaVencimentos(IDEscola, Ano, Mes, IDFF, DTOFV, Mid(Utilizador, 1, 50))
            End If


        Next


        '--------------------------------------------------------------------------------------
        'RECALCULO FICHEIROS CGA
        '-----------------------------------------------------------------------
        'Vamos fazer SEMPRE FALSE porque o FFRecalc para Recalculo obtem SEMPRE o 111
        'Sendo que o CGA são as da fonte 111 = COM VN
        '-----------------------------------------------------------------------
        'Quando esta rotina é usada nas Escolas tem a opção de FF Única ou Todas
        'Quando se opta por Todas no FFRecalc, este vem por defeito sempre com 111
        'porque os ficheiros que têm origem em mais que uma FF são apenas o CGA com 111 e 242
        'e o Seg Social com 111 e Outras.
        '--------------------------------------------------------------------------------------
        If FFRecalc = FFService.GetFF_111(Ano, "") Then
            Dim CGAService As New UtilVencimentosCGAService
            ' The CGA file is deleted and recalculated from the sheets just saved, so it must run
            ' after the two loops above.
            Dim IDFicheiroCGA As Integer = CGAService.DaIDFicheiroCGA(IDEscola, Ano, Mes)
            CGAService.ApagaFicheiroCGA(IDFicheiroCGA, Utilizador)
            Dim LFicheiroCGA As List(Of DTOLinhaFicheiroCGA) = CGAService.CalculaValoresFicheiroCGA(IDEscola, Ano, Mes, 0, False)
            ' If the calculation returns no lines, no CGA file is saved and no rounding correction
            ' runs.
            If LFicheiroCGA.Count > 0 Then
                CGAService.GravaFicheiroCGA(0, IDEscola, Ano, Mes, LFicheiroCGA, Mid(Utilizador, 1, 50))
                'Rectifica diferenças de arredondamento que possam surgir devido ao facto de alguns dos valores serem VARIÁVEIS
                Dim R As Double
                Dim D As Double
                Dim C As Double

                'Para identificar um Desconto Neg ou Pos
                Dim D111 As Double
                Dim DFF123 As Double
                Dim D242 As Double
                Dim C111 As Double
                Dim CFF123 As Double
                Dim C242 As Double

                Dim DIDos111 As Double
                Dim CIDos111 As Double

                Dim TemVN As Boolean

                Dim DIDosNO111 As Double
                Dim CIDosNo111 As Double

                ' Reads back the CGA file just saved, so the residues compare stored final values
                ' with stored per-source values.
                Dim DC_Quota_111MaisFF123MaisFF242 As DTOFicheiroCGA = CGAService.DaFicheiroCGA(IDEscola, Ano, Mes, True, "", False)
                For Each DC In DC_Quota_111MaisFF123MaisFF242.FicheiroCGA_Valores

                    R = DC.Remuneracao_Final
                    D = DC.Quota_Final
                    C = DC.Contribuicao_Final

                    D111 = DC.Quota_111
                    DFF123 = DC._Quota123
                    D242 = DC.Quota_242

                    C111 = DC.Contribuicao_111
                    CFF123 = DC._Contribuicao123
                    C242 = DC.Contribuicao_242

                    ' The inner sum is rounded before subtracting, so only a cent-level residue
                    ' remains. For example, D = 10.00 and quotas 5.33 + 2.33 + 2.33 = 9.99 give
                    ' DIDos111 = 0.01.
                    DIDos111 = UtilService.Arredonda(D - UtilService.Arredonda(D111 + DFF123 + D242, 2), 2)
                    CIDos111 = UtilService.Arredonda(C - UtilService.Arredonda(C111 + CFF123 + C242, 2), 2)

                    ' TemVN is true only when the FF 111 quota is nonzero. A worker paid only from
                    ' 123 or 242 is corrected with TemVN false.
                    TemVN = Not D111 = 0 'Se a quota for 0 então não tem vencimento do Estado

                    ' A correction is written only when the quota or the contribution residue is
                    ' nonzero. Rows whose totals match are left as saved.
                    If Not DIDos111 = 0 Or Not CIDos111 = 0 Then

                        DIDosNO111 = UtilService.Arredonda(D111 + DFF123 + D242, 2)
                        CIDosNo111 = UtilService.Arredonda(C111 + CFF123 + C242, 2)

                        CGAService.RectificaVencimentoDiferencasFicheiroCGA(DC.PK_FicheiroCGAValor, DC.FK_Pessoal, DC.FK_Vencimento, TemVN, 0, DIDos111, CIDos111, R, DIDosNO111, CIDosNO111, DC.FK_CodigoSituacao, DC.Codigo_Movimento, DC.Data_Efeito, Mid(Utilizador, 1, 50), 0)
                    End If
                Next
            End If
        End If

        '----------------------------------------------------------
        'RECALCULO de FICHEIRO SS
        'Este depende do FFRecalc, pois tem FF Próprias ( Outras, COMVN, CAF ) 
        'Sendo que os valores movimentados lá relativos aos abonos e descontos são das FF de Normal, rem123, rem242
        'Os Outras, COMVN, CAF transitam a todo o tempo por definição
        'Logo o FFRecalc ao vir COMVN, os anteriores ja deverão estar recalculados
        'COMVN, CAF, OUTRAS FF  
        '      OU
        'DESCONTOS ABONOS DAS 3 FF TODAS ( rem, 123, 242 )        
        '----------------------------------------------------------

        Dim SSService As New SegurancaSocialService
        ' The SS file is always rebuilt, whatever FFRecalc is. Only the rounding adjustment below
        ' is limited to FF 111.
        Dim IDFicheiroSS As Integer = SSService.DaIDFicheiroSS(IDEscola, Ano, Mes)
        SSService.ApagaFicheiroSS(IDFicheiroSS, Utilizador)
        'revisto quando criar ficheiro de Seguro Social, para calcular tendo em conta a opção do Mapa de Pessoal, ví: lbtregArquivoSS_Click 11-02-2014
        Dim LFicheiroSS As List(Of DTOLinhaFicheiroSS) = SSService.CalculaValoresFicheiroSS(IDEscola, Ano, Mes, TratarDiasHorarioIncompleto, False)

        If LFicheiroSS.Count > 0 Then
            SSService.GravaFicheiroSS(0, IDEscola, Ano, Mes, LFicheiroSS, Mid(Utilizador, 1, 50))

            'se FF Escolhida for a FFPrincipal, então Comm VN, Outras, FRF
            'Verificar as diferenças de arredondamento ao imputar com as classificações 01, 02, 03 os Abonos e Desc de SS            
            'Depois de Gravadas as Linhas do Ficheiro CRIAR SS, Obter as Colunas e Linhas a partir do Ficheiro SS,            
            If FFRecalc = FFService.GetFF_111(Ano, "") Then


                Dim DSService As New DescontosService
                Dim IDDescontoSS As Integer = DSService.DaIDDescontoSS
                Dim TotalDescontosSS111 As Double = GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), True)
                Dim TotalDescontosSSFF123 As Double = GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, FFService.GetFF_123(Ano, Mes, ""), True)
                Dim TotalDescontosSSFF242 As Double = GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, UtilVencimentosService.GetFF242(Ano), True)
                Dim TotalDescontosGuiasSS111 As Double = SSService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), IDDescontoSS)
                Dim TotalDescontosGuiasSSFF123 As Double = SSService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, FFService.GetFF_123(Ano, Mes, ""), IDDescontoSS)
                Dim TotalDescontosGuiasSSFF242 As Double = SSService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, UtilVencimentosService.GetFF242(Ano), IDDescontoSS)
                Dim TotalAbonosFichSS_DescontosGuiaSS As Double = 0
                Dim TotalDescFichSS111 As Double = 0
                Dim TotalDescFichSSFF123 As Double = 0
                Dim TotalDescFichSSFF242 As Double = 0
                Dim TotalLinhaTaxaDescontos As Double = 0
                Dim TotalDescontos242GuiaSS As Double = 0

                Dim LValoresGridTaxasSS_Ficheiro As List(Of Dictionary(Of String, List(Of Double))) = SSService.GetDicionariosValoresGridTaxasSS_Ficheiro(Ano, Mes, LFicheiroSS, 0)
                ' The returned list is read by position: 0 holds FF 111, 1 holds FF 123, 2 holds
                ' FF 242, 3 holds the other rates. Each dictionary must contain its source's key,
                ' or the lookup throws KeyNotFoundException.
                TotalDescFichSS111 = LValoresGridTaxasSS_Ficheiro(0)(FFService.GetFF_111(Ano, ""))(0)
                TotalDescFichSSFF123 = LValoresGridTaxasSS_Ficheiro(1)(FFService.GetFF_123(Ano, Mes, ""))(0)
                TotalDescFichSSFF242 = LValoresGridTaxasSS_Ficheiro(2)(UtilVencimentosService.GetFF242(Ano))(0)
                Dim LROut As Dictionary(Of String, List(Of Double)) = LValoresGridTaxasSS_Ficheiro(3) 'Descontos dos Abonos BRUTO e IAS Das Guias de Descontos
                For Each KeyDinTaxa As String In LROut.Keys
                    Dim TotalLOutDesc As Double = 0
                    Dim TotalLOutDescDaTaxa As Double = 0
                    For M = 0 To LROut(KeyDinTaxa).Count - 1
                        TotalLOutDesc += LROut(KeyDinTaxa)(M)
                    Next
                    Dim VTXOUT As Tuple(Of Double, String) = SSService.GetValorTaxaDoubleGridTaxasSS(KeyDinTaxa)
                    ' Each rate key's values are summed first and rounded once after applying the
                    ' percentage. For example, 400 + 600 at a rate of 23.75 gives 237.50. Rounding
                    ' happens per rate, so the total can differ from rounding the grand total.
                    TotalLOutDescDaTaxa = UtilService.Arredonda(TotalLOutDesc * (VTXOUT.Item1 / 100), 2)
                    TotalDescontos242GuiaSS += TotalLOutDescDaTaxa
                Next

                'Validações
                'Verificar as diferenças
                'Os CA - 01, 02, 03 ( RM, RM123, RM242 ) é ao CC 22 x que se deve ajustar
                'Os Extra CC --> 11 ( RM, RM123, RM242 ) 12 ( RM, RM123, RM242 ), 13 ( RM, RM123, RM242 ) e NOUTRAS os CC-21 ( RM, RM123, RM242 )                
                TotalAbonosFichSS_DescontosGuiaSS = UtilService.Arredonda(TotalDescFichSS111 + TotalDescFichSSFF123 + TotalDescFichSSFF242, 2)

                ' Any gap between the file total and the rate-based total is absorbed entirely by
                ' the FF 111 figure. For example, a file total of 500.02 against 500.00 lowers
                ' TotalDescFichSS111 by 0.02; the 123 and 242 figures never change.
                If Not TotalAbonosFichSS_DescontosGuiaSS = UtilService.Arredonda(TotalDescontos242GuiaSS, 2) Then
                    If TotalAbonosFichSS_DescontosGuiaSS > TotalDescontos242GuiaSS Then
                        TotalDescFichSS111 -= (TotalAbonosFichSS_DescontosGuiaSS - TotalDescontos242GuiaSS)
                    Else
                        TotalDescFichSS111 += (TotalDescontos242GuiaSS - TotalAbonosFichSS_DescontosGuiaSS)
                    End If
                End If

                ' Posts the difference between the file-side totals and the totals already on the
                ' sheets and guides of all three sources. It is rounded to 2 decimals, so a
                ' residue below half a cent counts as zero and nothing is posted.
                Dim DiferencasRemTotal As Double = UtilService.Arredonda(TotalDescFichSS111 + TotalDescFichSSFF123 + TotalDescFichSSFF242 - (TotalDescontosSS111 + TotalDescontosSSFF123 + TotalDescontosSSFF242 + TotalDescontosGuiasSS111 + TotalDescontosGuiasSSFF123 + TotalDescontosGuiasSSFF242), 2)
                If Not DiferencasRemTotal = 0 Then
                    ' When checkFolhaSSTemOutroMes_Adicional is true, only a difference between
                    ' -30 and 30 inclusive is posted. A larger one is left uncorrected. Otherwise
                    ' any nonzero difference is posted against FF 111.
                    If checkFolhaSSTemOutroMes_Adicional(Ano, Mes) Then
                        'Apenas atualiza se a Diferença for entre -30 e 30
                        If DiferencasRemTotal >= -30 AndAlso DiferencasRemTotal <= 30 Then
                            UpdateValorFolhasEntidadeSS(IDEscola, Ano, Mes, DiferencasRemTotal, FFService.GetFF_111(Ano, ""))
                        End If
                    Else
                        UpdateValorFolhasEntidadeSS(IDEscola, Ano, Mes, DiferencasRemTotal, FFService.GetFF_111(Ano, ""))
                    End If
                End If

            End If
        End If

        '----------------------------------------------------------
        'RECALCULO de FICHEIRO ADSE
        '----------------------------------------------------------

        Dim ADSEService As New ADSEService
        Dim IDFicheiroADSE As Integer = ADSEService.DaIDFicheiroADSE(IDEscola, Ano, Mes)
        Dim CodigoServico As String = ""
        Dim Nipc As String = ""
        Dim Nome As String = ""
        Dim ReferenciaDUC As String = ""
        Dim RetencaoOE As String = ""
        Dim NumeroFicheiro As Integer = 0

        ' Header fields are read from the existing ADSE file before it is deleted. The recreated
        ' file therefore keeps the same service code, NIPC, name, DUC reference, withholding and
        ' file number.
        With New DALPESSOAL.FicheiroADSE(IDFicheiroADSE)
            CodigoServico = .CodigoServico
            Nipc = .Nipc
            Nome = .Nome
            ReferenciaDUC = .ReferenciaDUC
            RetencaoOE = .RetencaoOE
            NumeroFicheiro = .NumeroFicheiro
        End With
        ADSEService.ApagaFicheiroADSE(IDFicheiroADSE, Utilizador)
        Dim LFicheiroADSE As List(Of DTOLinhaFicheiroADSE) = ADSEService.CalculaValoresFicheiroADSE(IDEscola, Ano, Mes, 0, False)

        If LFicheiroADSE.Count > 0 Then
            ADSEService.GravaFicheiroADSE(0, IDEscola, Ano, Mes, CodigoServico, Nipc, Nome, ReferenciaDUC, RetencaoOE, NumeroFicheiro, LFicheiroADSE, Mid(Utilizador, 1, 50))
        End If

        'Recalcular Requisicao de Fundos
        For F = 0 To LFF.Count - 1 'Processa REQUISICAO DE FUNDOS

            Dim IDFF As Integer = LFF(F)

            ' Without an explicit list, only FF 111 and FF 242 get requisitions. With one, every
            ' source in it is processed.
            If {FFService.GetFF_111(Ano, ""), UtilVencimentosService.GetFF242(Ano)}.Contains(IDFF) OrElse LFFParaRecalculo.Count > 0 Then

                Dim reqService As New RequisicaoFundosService
                Dim vCriaNovaReqFundos As Boolean = True

                If VerificaExportacao Then
                    ' With VerificaExportacao set, a requisition with any export date is left
                    ' untouched and not rebuilt.
                    vCriaNovaReqFundos = reqService.DaUltimaDataExportacaoRequisicaoFundos(IDEscola, Ano, Mes) = ""
                End If

                If (vCriaNovaReqFundos) Then
                    Dim NumeroRequisicaoFundos As Integer = 0
                    Dim ObservacoesRequisicaoFundos As String = ""

                    Dim IDReqFundos As Integer = reqService.DaIDRequisicaoFundos(IDEscola, Ano, Mes, IDFF)
                    Dim IDPlanoAplicacaoVerbas As Integer = reqService.DaIDPlanoAplicacaoVerbas(IDEscola, Ano, Mes, IDFF)

                    ' Number and observations are read before the delete below, so the rebuilt
                    ' requisition keeps them.
                    With New DALPESSOAL.RequisicaoFundo(IDReqFundos)
                        If .NumeroRequisicaoHasValue Then NumeroRequisicaoFundos = .NumeroRequisicao
                        ObservacoesRequisicaoFundos = .Observacoes
                    End With
                    reqService.ApagaRequisicaoFundos(IDReqFundos, Utilizador)
                    reqService.ApagaPlanoAplicacaoVerbas(IDPlanoAplicacaoVerbas, Utilizador)

                    Dim DTOReqFundos As DTOrequisicaoFundos = reqService.DaDadosRequisicaoFundos(IDEscola, Ano, Mes, IDFF, EscolaContinente, Mid(Utilizador, 1, 50), 0)
                    Dim DTOPlAplicaVerbas As DTOPlanoAplicacaoVerbas = reqService.DaDadosPlanoAplicacaoVerbas(IDEscola, Ano, Mes, IDFF)
                    ' The number read from the old requisition is reused. A new one, last number
                    ' of the year + 1, is taken only when none existed.
                    If NumeroRequisicaoFundos = 0 Then
                        NumeroRequisicaoFundos = reqService.GetUltimoNumeroRequisicaoFundos(IDEscola, Ano) + 1
                    End If
                    If DTOReqFundos.ReqFundos_Rubricas.Count <> 0 Then

                        Dim vPotencialGravar As Boolean = True
                        If IDFF <> FFService.GetFF_111(Ano, "") Then
                            ' For sources other than FF 111, the requisition is saved only if some
                            ' rubric has a nonzero value in one of these activity columns. The old
                            ' requisition and plan were already deleted above, so a false here
                            ' leaves none for this source and month.
                            If Not DTOReqFundos.ReqFundos_Rubricas.Exists(Function(x) Not x.Valor_Activ190 = 0.00 OrElse Not x.Valor_Activ191 = 0.00 OrElse Not x.Valor_Activ192 = 0.00 OrElse Not x.Valor_Activ197 = 0.00 OrElse Not x.Valor_Activ198 = 0.00 OrElse Not x.Valor_Activ199 = 0.00 OrElse Not x.Valor_Activ957 = 0.00 OrElse Not x.Valor_Activ519 = 0.00) Then
                                vPotencialGravar = False
                            End If
                        End If

                        If vPotencialGravar Then

                            reqService.GravaRequisicaoFundos(IDEscola, Ano, Mes, IDFF, NumeroRequisicaoFundos, ObservacoesRequisicaoFundos, DTOReqFundos.ReqFundos_Rubricas, Mid(Utilizador, 1, 50))
                            reqService.GravaPlanoAplicacaoVebas(IDEscola, Ano, Mes, IDFF, DTOPlAplicaVerbas.AplicacaoVerbas_Rubricas, Mid(Utilizador, 1, 50))

                        End If
                    End If

                End If

            End If

        Next

        'Obter as Guias de Descontos Vencimentos
        If FFRecalc = FFService.GetFF_111(Ano, "") Then
            Dim LGuiasDesVen As List(Of DTOGuiaDescontoVencimento) = DaGuiasDescontosVencimentos(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), False)
            ' Guides are rebuilt only if none of them has a payment date. If any is paid, all
            ' existing guides are kept and no new ones are created.
            If LGuiasDesVen.Where(Function(x) Not x.Data_Pagamento = "").Count = 0 Then
                'Apagar Vencimentos Descontos
                For Each xGuia In LGuiasDesVen
                    ApagaGuiaDescontoVencimento(xGuia.PK_GuiaDescontoVencimento, "RECALCULOU FOLHAS", Utilizador)
                Next

                'AUTOMATICO CRIAR AS GUIAS DE DESCONTO/VENCIMENTOS A PAGAR NAS FONTES DE FINANCIAMENTO 111 e 242 ( OBRIGATORIO EM CONTAS DE CAIXA )
                Dim MesPesqGuiaSS As Integer = Mes
                ' Months above 12 are additional months. The emission date uses their normal
                ' month.
                If Mes > 12 Then
                    MesPesqGuiaSS = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
                End If
                ' Builds "23-MM-" followed by the year, with the day fixed at 23. Month 3 gives
                ' "23-03-".
                Dim DataEmissao As String = "23-" & If(MesPesqGuiaSS < 10, "0", "") & MesPesqGuiaSS & "-" & Ano
                ' New guides are numbered from the last existing number + 1.
                Dim UltimaGuiaDescVenc As Integer = DaUltimoNumeroGuia(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""))
                Dim LFFAEmitirGuia As List(Of Integer) = {FFService.GetFF_111(Ano, "")}.ToList
                ' FF 242 guides are issued only from 2014 onward. Earlier years get FF 111 guides
                ' only.
                If Not Ano < 2014 Then
                    LFFAEmitirGuia.Add(UtilVencimentosService.GetFF242(Ano))
                End If
                CriaGuiasDescontoVencimentosAutomaticas(IDEscola, Ano, Mes, LFFAEmitirGuia, UtilService.CDateMinha(DataEmissao), UltimaGuiaDescVenc + 1, Mid(Utilizador, 1, 50))
            End If
        End If

        'FICHEIRO DE TRANFERÊNCIAS BANCÁRIAS
        Dim BancosService As New BancosService
        Dim IDFicheiroBanco As Integer = BancosService.DaIDFicheiroBanco(IDEscola, Ano, Mes)
        Dim ReferenciaEscolaBanco As String = ""
        Dim NIBEscola As String = ""
        Dim DataTransferencia As Date
        With New DALPESSOAL.FicheiroBanco(IDFicheiroBanco)
            ReferenciaEscolaBanco = .ReferenciaEscolaBanco
            NIBEscola = .NIBEscola
            DataTransferencia = .DataTransferencia
        End With
        BancosService.ApagaFicheiroBanco(IDFicheiroBanco, Utilizador)
        BancosService.CalculaValoresFicheiroBanco(IDEscola, Ano, Mes, Mid(Utilizador, 1, 50))
        If Not IDFicheiroBanco = 0 Then BancosService.RepoeDadosFicheiroBanco(IDEscola, Ano, Mes, ReferenciaEscolaBanco, NIBEscola, DataTransferencia, Mid(Utilizador, 1, 50))

        'FICHEIRO DO IRS
        If Ano >= 2013 Then
            Dim IRSService As New IRSService
            Dim IDFicheiroIRS As Integer = IRSService.DaIDFicheiroIRS(IDEscola, Ano, Mes)
            ' The IRS file is deleted only when one exists. The IRS block runs only from 2013
            ' onward.
            If Not IDFicheiroIRS = 0 Then IRSService.ApagaFicheiroIRS(IDFicheiroIRS, Utilizador, "APAGOU (Recalcular Folhas)")
            IRSService.DaFicheiroIRS(IDEscola, Ano, Mes, False, Mid(Utilizador, 1, 50), False)
        End If

    End Sub

#Region "Métodos Externos"
    ''' <summary>
    ''' Returns the smallest FonteFinanciamento among the school's sheets for the month, since the
    ''' order is ascending and the first row is taken. Returns 0 when there are no sheets or that
    ''' value is null.
    ''' </summary>
    Public Function GetUltimaFFGravadaFolhasVenc(IDEscola As Integer, Ano As Integer, Mes As Integer) As Integer

        Dim SSQry As DataSet = DB.Select(FolhasVencimento.Columns.FonteFinanciamento).From(FolhasVencimento.Schema).Where(FolhasVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).And(FolhasVencimento.Columns.Ano).IsEqualTo(Ano).And(FolhasVencimento.Columns.Mes).IsEqualTo(Mes).OrderAsc(FolhasVencimento.Columns.FonteFinanciamento).ExecuteDataSet
        If SSQry.Tables(0).Rows.Count = 0 Then Return 0

        If SSQry.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return 0
        Return SSQry.Tables(0).Rows(0).Item(0)

    End Function

    ''' <summary>
    ''' Lists the distinct rubrics used on any of the school's sheets in the whole year, ordered by
    ''' economic classification.
    ''' </summary>
    Public Function GetRubricasUsadasFolhasVencimentos(IDEscola As Integer, Ano As Integer) As List(Of DTOVencimentoAbono)

        Dim LDados As New List(Of DTOVencimentoAbono)

        Dim Qry As String =
                "SELECT DISTINCT " &
                TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & ", " &
                TabelaRubrica.ClassificacaoEconomicaColumn.QualifiedName & ", " &
                TabelaRubrica.DesignacaoColumn.QualifiedName & " "

        Qry &=
            "FROM " & Tables.FolhasVencimento & " INNER JOIN "
        Qry &=
            Tables.FolhasVencimentosDescricao & " ON " &
            FolhasVencimento.Pk_FolhasVencimentosColumn.QualifiedName & " = " &
            FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn.QualifiedName & " INNER JOIN "
        Qry &=
            Tables.FolhasVencimentosDescricaoRubrica & " ON  "
        Qry &=
            FolhasVencimentosDescricao.Pk_FolhasVencimentosDescricaoColumn.QualifiedName & " = " &
            FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricaoColumn.QualifiedName & " INNER JOIN "
        Qry &=
            Tables.TabelaRubrica & " ON " &
            FolhasVencimentosDescricaoRubrica.Fk_RubricaColumn.QualifiedName & " = " &
            TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "

        Qry &=
            "WHERE (" &
                FolhasVencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" &
                FolhasVencimento.AnoColumn.QualifiedName & " = @Ano) "

        Qry &=
            "ORDER BY " &
                TabelaRubrica.ClassificacaoEconomicaColumn.QualifiedName & " "

        ' School and year are passed as SQL parameters, not concatenated into the query text.
        Dim DT As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Qry, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano))

        For Each DR As DataRow In DT.Rows
            ' Only ID, classification and designation are filled; every other field is zero, empty
            ' or False. Missing columns fall back to 0 or "".
            LDados.Add(New DTOVencimentoAbono(0, 0, DR.Try("Pk_TabelaRubrica", 0), DR.Try("ClassificacaoEconomica", ""), DR.Try("Designacao", ""), "", 0, False, 0, 0, 0))
        Next

        Return LDados

    End Function

#End Region


End Class
End Namespace
