' Recomputes a salary slip's deductions and totals, and saves slips. For staff paid from more than
' one funding source, it also creates the companion slip and reconciles CGA and ADSE file lines
' with it. ActualizaDescontos sends each deduction to a type-specific calculator, writes the
' results back into the deduction objects, then rebuilds the slip totals from the slip's own
' lists. SaveVencimento saves through GravaVencimento, may generate the second-source slip with
' SaveVencimentoAutomatico, corrects differences between per-source and final amounts, and for new
' slips stores accumulated IRS figures in the observations. ApagaAbonosQueNaoSaoUSados deletes
' stored allowance rows that the given allowance list no longer contains.
Imports MilaLia.Auxilio
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports SisoDb.Resources
Imports SubSonic
Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class VencimentosService

#Region "Extensão Vencimentos"

    ''' <summary>
    ''' Recalculates every deduction in DTODescontos in place and returns VencGeral with its three
    ''' totals rebuilt. Each case copies only the fields its calculator fills, so other fields of
    ''' the deduction object keep their earlier values.
    ''' </summary>
    Private Function ActualizaDescontos(IDEscola As Integer, PKPessoal As Integer, AnoVenc As Integer, MesVenc As Integer, HorarioCompleto As Double, VencimentoHorario As Double, PKVencimento As Integer, DTODescontos As List(Of DTOVencimentoDesconto), ByVal VencGeral As DTOVencimento, SoCalculaDescontos As Boolean, LogUtilizadorIP As String, Docente As Boolean, EscolaMultiM As Boolean, IdVencimentoOpcional As Integer) As DTOVencimento

        ' A full schedule of zero is replaced by 1 before it reaches CalculaDesconto_SS, so that
        ' call never receives a zero schedule.
        If HorarioCompleto = 0 Then
            HorarioCompleto = 1
        End If
        Dim LdtoRetroIRSDetalhes As New List(Of DTOVencimentoDescontoIRSRetroDetail)
        Dim LdtoRetroIRSSuplDetalhes As New List(Of DTOVencimentoDescIRSRetroSuplDetail)


        ' These personal deduction records are matched to general deductions by FK_Desconto in the
        ' Case Else branch below.
        Dim ldtoPessoalDescontos As List(Of DTOPessoalDescontos) = New PessoalService().GetListaPessoalDescontos_NaoNormais(PKPessoal)

        ' Holds the PK_PessoalDesconto values already consumed in this run, starting with the
        ' sentinel -1. When two deductions share the same FK_Desconto, each one then takes a
        ' different personal record in list order.
        Dim LIDTipoDesconto As List(Of Integer) = New List(Of Integer)
        LIDTipoDesconto.Add(-1)
        ' Holds the first day of the slip month as "dd-MM-yyyy". For months above 12 it stays
        ' empty, and the date-limit check below is skipped. Example: MesVenc 3 gives "01-03-"
        ' followed by the year.
        Dim limiteDescontos As String = ""
        If MesVenc <= 12 Then
            limiteDescontos = "01" & "-" & If(MesVenc < 10, "0", "") & CStr(MesVenc) & "-" & CStr(AnoVenc)
        End If

        For Each DTO As DTOVencimentoDesconto In DTODescontos 'NORMAIS, TUDO O QUE NÃO É SS,ADSE E CGA
            Dim DTODesc As DTOVencimentoDesconto = Nothing
            ' Types 3 and 33 go to the ADSE calculator, 4 to CGA, 5 to IRS, 555 to supplementary
            ' IRS and 12 to SS. Every other type is handled by CalculaDesconto_Geral.
            Select Case DTO.Tipo_Desconto
                Case 3, 33
                    'acerto brutos
                    DTODesc = CalculaDesconto_ADSE(PKVencimento, AnoVenc, MesVenc, IDEscola, PKPessoal, VencGeral.Vencimentos_Abonos, VencGeral, DTO.Tipo_Desconto, False)
                    DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    DTO.DTO_DescADSE = DTODesc.DTO_DescADSE
                Case 4
                    'acerto brutos
                    DTODesc = CalculaDesconto_CGA(IDEscola, PKPessoal, AnoVenc, MesVenc, PKVencimento, VencGeral.Vencimentos_Abonos, VencGeral, EscolaMultiM)

                    DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    DTO.DTO_DescCGA = DTODesc.DTO_DescCGA
                Case 5 'IRS
                    ' Retroactive IRS details already attached to the incoming deduction are
                    ' passed on. Without them, the calculator gets an empty list.
                    If DTO.DTO_DescIRS._LdtoRetroIRSDetalhes IsNot Nothing Then
                        LdtoRetroIRSDetalhes = DTO.DTO_DescIRS._LdtoRetroIRSDetalhes
                    End If

                    'acerto brutos
                    DTODesc = CalculaDesconto_IRS(PKVencimento, IDEscola, PKPessoal, AnoVenc, MesVenc, VencGeral.Vencimentos_DadosFunc.Vencimentos_Base, VencGeral.Vencimentos_DadosFunc.Vencimento_Horario, VencGeral.Vencimentos_Abonos, VencGeral.Vencimento_RubricaPrincipal, VencGeral.Vencimento_SFN, VencGeral.Vencimento_CessacaoFunc, LdtoRetroIRSDetalhes, VencGeral.Vencimento_SubRefeicao, IdVencimentoOpcional, VencGeral)
                    DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    DTO.TaxaIRS_Retroactivo = DTODesc.TaxaIRS_Retroactivo
                    DTO.TaxaIRS_Vencimento = DTODesc.TaxaIRS_Vencimento
                    DTO.DTO_DescIRS = DTODesc.DTO_DescIRS
                Case 555 'IRS SUPLEMENTAR
                    ' Same handling as for IRS: existing supplementary retroactive details are
                    ' reused, otherwise an empty list is passed.
                    If DTO.DTO_DescIRSSuplementar._LDTOIRSRetroDetail IsNot Nothing Then
                        LdtoRetroIRSSuplDetalhes = DTO.DTO_DescIRSSuplementar._LDTOIRSRetroDetail
                    End If

                    'acerto brutos
                    DTODesc = CalculaDesconto_IRSSuplementar(PKVencimento, IDEscola, PKPessoal, AnoVenc, MesVenc, VencGeral, VencGeral.Vencimentos_Descontos, LogUtilizadorIP, LdtoRetroIRSSuplDetalhes, EscolaMultiM, False)


                    DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    DTO.DTO_DescIRSSuplementar = DTODesc.DTO_DescIRSSuplementar
                Case 12 'SS
                    'acerto brutos
                    DTODesc = CalculaDesconto_SS(IDEscola, PKPessoal, PKVencimento, AnoVenc, MesVenc, VencGeral.Vencimentos_Abonos, VencGeral.Vencimento_SFN, VencGeral.Vencimento_RubricaPrincipal, VencGeral.Vencimento_Parentalidade, VencGeral.Vencimento_CessacaoFunc, VencGeral, VencGeral.Vencimentos_DadosFunc.Vencimentos_Base, HorarioCompleto, VencimentoHorario, Docente)

                    DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    DTO.DTO_DescSS = DTODesc.DTO_DescSS
                Case Else
                    'acerto brutos
                    Dim PKPessoalDesconto As Integer = 0
                    Dim FKDesconto As Integer = DTO.FK_Desconto

                    ' Picks the first personal record for this FK_Desconto that has not been used
                    ' yet. If none is found, PKPessoalDesconto stays 0.
                    Dim DtoPessoalDesconto = ldtoPessoalDescontos.Find(Function(x) x.FK_Desconto = FKDesconto AndAlso Not LIDTipoDesconto.Contains(x.PK_PessoalDesconto))
                    If (DtoPessoalDesconto IsNot Nothing) Then
                        ' Only limits longer than five characters are treated as set. The limit is
                        ' compared with the first day of the slip month.
                        If (limiteDescontos <> "" And (DtoPessoalDesconto.Data_Limite.Length() > 5)) Then
                            ' A limit earlier than the slip month means the deduction has expired.
                            ' The loop moves on, leaving Valor_Desconto unchanged and not
                            ' recording the personal record as used.
                            If (CDateMinha(DtoPessoalDesconto.Data_Limite) < CDateMinha(limiteDescontos)) Then
                                'nao carrega
                                Continue For
                            End If
                        End If
                        PKPessoalDesconto = DtoPessoalDesconto.PK_PessoalDesconto
                    End If

                    ' The PK is recorded even when it is 0, so several unmatched deductions each
                    ' add another 0 to the list.
                    LIDTipoDesconto.Add(PKPessoalDesconto)
                    DTODesc = CalculaDesconto_Geral(PKVencimento, AnoVenc, MesVenc, PKPessoal, DTO.FK_Desconto, PKPessoalDesconto, VencGeral.Vencimentos_Abonos, VencGeral, VencGeral.Vencimentos_DadosFunc.Vencimentos_Base, DTODescontos)
                    ' A Nothing result leaves the previous Valor_Desconto in place.
                    If DTODesc IsNot Nothing Then
                        DTO.Valor_Desconto = DTODesc.Valor_Desconto
                    End If
            End Select

        Next

        '** REFAZ OS TOTAIS DO VENCIMENTO
        Dim ValorTotalAbonos As Double = 0
        ' Sums are accumulated unrounded and rounded to two decimals only at the end. Example:
        ' allowances 1200 and 150 and deductions 300 and 95.5 give Total_Abonos 1350,
        ' Total_Descontos 395.5 and Total_Receber 954.5.
        Dim ValorTotalDescontos As Double = 0
        Dim ValorTotalReceber As Double = 0
        For Each AB As DTOVencimentoAbono In VencGeral.Vencimentos_Abonos
            ValorTotalAbonos += AB.Valor_Abono
        Next
        ' The totals read VencGeral.Vencimentos_Descontos, not the DTODescontos parameter.
        For Each AB As DTOVencimentoDesconto In VencGeral.Vencimentos_Descontos
            ValorTotalDescontos += AB.Valor_Desconto
        Next

        VencGeral.Vencimentos_DadosFunc.Total_Abonos = Arredonda(ValorTotalAbonos, 2)
        VencGeral.Vencimentos_DadosFunc.Total_Descontos = Arredonda(ValorTotalDescontos, 2)
        'acerto brutos
        VencGeral.Vencimentos_DadosFunc.Total_Receber = Arredonda(ValorTotalAbonos - ValorTotalDescontos, 2)

        Return VencGeral

    End Function

    ''' <summary>
    ''' Saves the slip and returns its id from GravaVencimento. Optionally it creates the companion
    ''' slip for a second funding source, then corrects the CGA, ADSE and supplementary IRS amounts
    ''' across sources. TaxaReducaoFF111 may be changed inside to the rate stored on the saved slip.
    ''' </summary>
    Public Function SaveVencimento(IDEscola As Integer, Utilizador As String, PessoalDocente As Boolean, EscolaEscolaContinente As Boolean, DTOV As DTOVencimento, VerificaSegundaFonteFinanciamento As Boolean, LogUtilizadorIP As String, EscolaMultiM As Boolean, Angola As Boolean, NIFEscola As String, CaboVerde As Boolean, Optional TaxaReducaoFF111 As Double = 0) As Integer

        '*******************CASO DE UMA ESCOLA DE ANGOLA GRAVA A PARTE DO PROCESSAMENTO EXTRA*******
        If Angola Then
            'vê se já existe algum valor de processamento extra se a info do processamento extra estiver preenchida.
            If DTOV._VencimentoProcessamentoExtra IsNot Nothing AndAlso DTOV.Vencimentos_DadosFunc.PK_Vencimento = 0 Then
                ' The extra-processing slip is saved first, and only for a slip not yet stored (PK
                ' 0). Multi-school, Angola and NIF are passed as False, False and empty.
                GravaVencimento(IDEscola, Utilizador, DTOV._VencimentoProcessamentoExtra, LogUtilizadorIP, False, False, "")
            End If
        End If
        '***************************************************************************************************

        Dim idVencimento As Integer = GravaVencimento(IDEscola, Utilizador, DTOV, LogUtilizadorIP, EscolaMultiM, Angola, NIFEscola)
        'Verifica se o vencimento é em regime de pluri-labore, tem vencimento com duas fontes de financiamento + 111 ou 123 + 242, e se em ambos os casos em FF há horário suficiente para ser processado nos dois vencimentos
        'se sim, 
        'gera o vencimento na mesma mas com horário nulo da segunda fonte de financiamento
        'gera o outro vencimento automáticamente caso ainda não exista.
        'para o ano de 2018 os vencimentos gerados em segunda fonte, 242 e 123, seram separados por um flag em vez de colocarem horario 0. Assim evita-se ter que alterar todos as queries do sistema.
        If VerificaSegundaFonteFinanciamento = True Then

            ' Everything in this block runs only when the caller asks for the second-source check.
            Dim TIService As New TempoServicoService
            Dim UtilVencimentos As New UtilVencimentosService
            Dim FFAAprocessar As Integer = 0

            'obtem o horário da pessoa para efeitos de vencimento.
            Dim horarios As DTOPessoalTempoServico = TIService.DaHorarioSemanalCompleto(DTOV.FK_Pessoal, PessoalDocente, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento)

            ' Within each branch, the second If overwrites the first. Example: a 111 slip with
            ' hours in both 242 and 123 ends with the 123 source chosen.
            If DTOV.Vencimentos_DadosFunc.Fonte_Financiamento = FFService.GetFF_111(DTOV.Ano_Vencimento) Then
                'pluri-labore com 111
                'caso tenha horário em 242 o seu Vencimento está separado do 111
                'caso tenha horário em 123 o seu Vencimento está junto do 111
                If horarios.Horario_FF242 <> 0 Then FFAAprocessar = UtilVencimentosService.GetFF242(DTOV.Ano_Vencimento)
                If horarios.Horario_FF123 <> 0 Then FFAAprocessar = FFService.GetFF_123(DTOV.Ano_Vencimento, DTOV.Mes_Vencimento)
            ElseIf DTOV.Vencimentos_DadosFunc.Fonte_Financiamento = FFService.GetFF_123(DTOV.Ano_Vencimento, DTOV.Mes_Vencimento) Then
                'pluri-labore com 123
                'caso tenha horário em 242 o seu Vencimento está junto do 123
                'caso tenha horário em 111 o seu Vencimento está separado do 123
                If horarios.Horario_FF111 <> 0 Then FFAAprocessar = FFService.GetFF_111(DTOV.Ano_Vencimento)
                If horarios.Horario_FF242 <> 0 Then FFAAprocessar = UtilVencimentosService.GetFF242(DTOV.Ano_Vencimento)
            ElseIf DTOV.Vencimentos_DadosFunc.Fonte_Financiamento = UtilVencimentosService.GetFF242(DTOV.Ano_Vencimento) Then
                'pluri-labore com 242
                'caso tenha horário em 111 o seu Vencimento está separado do 242
                'caso tenha horário em 123 o seu  Vencimento está separado do 242
                If horarios.Horario_FF111 <> 0 Then FFAAprocessar = FFService.GetFF_111(DTOV.Ano_Vencimento)
                If horarios.Horario_FF123 <> 0 Then FFAAprocessar = FFService.GetFF_123(DTOV.Ano_Vencimento, DTOV.Mes_Vencimento)
            Else
                ' No second source is processed for a slip whose source is none of 111, 123 or 242.
                FFAAprocessar = 0
            End If
            ' Zero means no other source has hours, so nothing more is generated or reconciled.
            If FFAAprocessar <> 0 Then

                'gera se já n existir.
                Dim idVencimento2 As Integer = UtilVencimentos.DaPKVencimento(IDEscola, DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, FFAAprocessar)
                ' The companion slip and all the reconciliation below happen only when no slip
                ' exists yet for that source. Saving again after it exists skips this whole
                ' section.
                If idVencimento2 = 0 Then

                    '*****************************TAXA REDUCAO DO PA1 NO PLURILABORE----------------------------
                    If TaxaReducaoFF111 = 0 Then
                        ' When the caller gave no reduction rate, the rate stored on the
                        ' just-saved main slip is loaded by its id and used. The rate is then
                        ' passed to the generated slip and to the remuneration comparison.
                        Dim VencimentoDB As InovarDal.DALPESSOAL.Vencimento = New InovarDal.DALPESSOAL.Vencimento(idVencimento)
                        If VencimentoDB.TaxaReducaoSalarialHasValue Then
                            TaxaReducaoFF111 = VencimentoDB.TaxaReducaoSalarial
                        End If
                    End If

                    '***************************************************************************************************

                    SaveVencimentoAutomatico(IDEscola, DTOV.FK_Pessoal, PessoalDocente, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, FFAAprocessar, DTOV.Vencimentos_DadosFunc.Actividade_Vencimentos, EscolaEscolaContinente, "PROCESSAMENTO NORMAL", Utilizador, LogUtilizadorIP, EscolaMultiM, Angola, NIFEscola, CaboVerde, TaxaReducaoFF111)

                    'corre codigo para transferir valores dos FF da cga/adse de acordo com a variação já feita em 111.
                    Dim UtilCGA As New UtilVencimentosCGAService
                    ' Recomputes the CGA file lines for this person and month after both slips
                    ' exist, so the per-source amounts include the new slip.
                    Dim LIQCGA As List(Of DTOLinhaFicheiroCGA) = UtilCGA.CalculaValoresFicheiroCGA(IDEscola, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV.FK_Pessoal, False)
                    Dim RectificouAlgumValorVencimentoPrincipal As Boolean = False
                    Dim FF_111 = FFService.GetFF_111(DTOV.Ano_Vencimento)



                    ' For each line, the difference between the expected total and the sum of the
                    ' 111, 123 and 242 parts is found for remuneration, quota and contribution. A
                    ' non-zero difference is then posted through the rectification service.
                    For Each LFC In LIQCGA

                        'garante que a variação é positiva ou negativa  dos valores.
                        Dim VariacaoRemuneracao As Double = 0
                        Dim VariacaoQuota As Double = 0
                        Dim VariacaoContribuicao As Double = 0

                        '************ confirma se o valor da remuneração em 111 foi alterado. *************
                        Dim AnoVencimento As Integer = DTOV.Ano_Vencimento
                        Dim MesVencimento As Integer = DTOV.Mes_Vencimento

                        If MesVencimento <= 12 Then

                            ' A remuneration difference is sought only for situation codes "01"
                            ' and "30", with an effect date on the first of the slip month and
                            ' movement code 0. All other lines keep a zero remuneration
                            ' difference.
                            If LFC.Codigo_Situacao = "01" Or LFC.Codigo_Situacao = "30" Then
                                If LFC.Data_Efeito = "01" & "-" & If(MesVencimento < 10, "0", "") & CStr(MesVencimento) & "-" & CStr(AnoVencimento) Then
                                    If LFC.Codigo_Movimento = 0 Then

                                        Dim ValorRemuneracaoNovo As Double = 0
                                        Dim ValorRemuneracaoNovo_123var As Double = 0
                                        Dim ValorRemuneracaoNovo_242var As Double = 0

                                        With DTOV.Vencimentos_DadosFunc
                                            Dim Remuneracao As Double = 0

                                            ' When the three source schedules add up to the full
                                            ' schedule, the whole base is expected. When the full
                                            ' schedule is zero, the expected pay stays 0.
                                            If (.Horario_FF111 + .Horario_FF123 + .Horario_FF242) = .Horario_Completo Then
                                                Remuneracao = .Vencimentos_Base
                                            Else
                                                If .Horario_Completo <> 0 Then

                                                    ValorRemuneracaoNovo = Arredonda(.Vencimentos_Base * .Horario_FF111 / .Horario_Completo, 2)
                                                    ValorRemuneracaoNovo_123var = Arredonda(.Vencimentos_Base * .Horario_FF123 / .Horario_Completo, 2)
                                                    ValorRemuneracaoNovo_242var = Arredonda(.Vencimentos_Base * .Horario_FF242 / .Horario_Completo, 2)

                                                    ' The 123 share is included in the compared pay.
                                                    ' Example: base 1500, full schedule 35, FF111 20,
                                                    ' FF123 10, FF242 0. The hours total 30, not 35, so
                                                    ' 111 = 857.14, 123 = 428.57, 242 = 0 and
                                                    ' Remuneracao = 1285.71.
                                                    Remuneracao = ValorRemuneracaoNovo + ValorRemuneracaoNovo_123var + ValorRemuneracaoNovo_242var
                                                End If
                                            End If

                                            ' The expected pay is reduced by the same rate used
                                            ' for the generated slip before it is compared.
                                            Dim RemuneracaoAposTAxaReducao As Double = UtilVencimentos.AplicaTaxaAValor(Remuneracao, TaxaReducaoFF111)

                                            If Arredonda(LFC.Remuneracao_111 + LFC._Remuneracao123 + LFC.Remuneracao_242, 2) <> Arredonda(RemuneracaoAposTAxaReducao, 2) Then

                                                VariacaoRemuneracao = Arredonda(RemuneracaoAposTAxaReducao - (LFC.Remuneracao_111 + LFC._Remuneracao123 + LFC.Remuneracao_242), 2)
                                                ' Only differences within one unit are kept, as
                                                ' rounding corrections. Example: expected 1285.71
                                                ' against a line sum of 1285.70 gives 0.01, while a
                                                ' gap of 5 is discarded.
                                                If VariacaoRemuneracao > 1 Or VariacaoRemuneracao < -1 Then VariacaoRemuneracao = 0

                                            End If

                                        End With

                                    End If
                                End If
                            End If
                        End If

                        '************verifica se o valor da quota em 111 foi alterado. *************
                        If Arredonda(LFC.Quota_111 + LFC._Quota123 + LFC.Quota_242, 2) <> LFC.Quota_Final Then
                            ' Quota and contribution differences have no size limit. The final
                            ' value minus the rounded sum of the three parts is used as it stands.
                            VariacaoQuota = Arredonda(LFC.Quota_Final - Arredonda(LFC.Quota_111 + LFC._Quota123 + LFC.Quota_242, 2), 2)
                        End If


                        '************verifica se o valor da contribuição em 111 foi alterado. *************
                        If Arredonda(LFC.Contribuicao_111 + LFC._Contribuicao123 + LFC.Contribuicao_242, 2) <> LFC.Contribuicao_Final Then
                            VariacaoContribuicao = Arredonda(LFC.Contribuicao_Final - Arredonda(LFC.Contribuicao_111 + LFC._Contribuicao123 + LFC.Contribuicao_242, 2), 2)
                        End If


                        ' A line with no 111 quota is treated as having no 111 slip. This flag
                        ' goes to the rectification and, for "01" lines, selects which source
                        ' FF_111 points to.
                        Dim TemVencimentoFF111 As Boolean = (LFC.Quota_111 <> 0)

                        If VariacaoRemuneracao <> 0 Or VariacaoQuota <> 0 Or VariacaoContribuicao <> 0 Then
                            ' The totals passed along are the current three-part sums; only
                            ' remuneration already includes its difference.
                            Dim RemuneracaoAx As Double = Arredonda(LFC.Remuneracao_111 + LFC._Remuneracao123 + LFC.Remuneracao_242 + VariacaoRemuneracao, 2)
                            Dim QuotaAx As Double = Arredonda(LFC.Quota_111 + LFC._Quota123 + LFC.Quota_242, 2)
                            Dim ContribuicaoAx As Double = Arredonda(LFC.Contribuicao_111 + LFC._Contribuicao123 + LFC.Contribuicao_242, 2)


                            Select Case LFC.Codigo_Situacao

                                Case "01"
                                    UtilCGA.RectificaVencimentoDiferencasFicheiroCGA(LFC.PK_FicheiroCGAValor, DTOV.FK_Pessoal, LFC.FK_Vencimento, TemVencimentoFF111, VariacaoRemuneracao, VariacaoQuota, VariacaoContribuicao, RemuneracaoAx, QuotaAx, ContribuicaoAx, LFC.FK_CodigoSituacao, LFC.Codigo_Movimento, LFC.Data_Efeito, LogUtilizadorIP)
                                    RectificouAlgumValorVencimentoPrincipal = True
                                    If Not TemVencimentoFF111 Then
                                        If (LFC._Quota123 <> 0) Then
                                            ' After this, FF_111 holds the 123 or 242 source. Any
                                            ' later "30" line, and the final principal-rubric
                                            ' check, then use that source. A "30" line processed
                                            ' before the "01" line still uses the 111 source, so
                                            ' the order of lines matters.
                                            FF_111 = FFService.GetFF_123(AnoVencimento, MesVencimento)
                                        Else
                                            FF_111 = UtilVencimentosService.GetFF242(AnoVencimento)
                                        End If
                                    End If
                                Case "30"

                                    UtilCGA.RectificaVencimentoDiferencasFicheiroCGA(LFC.PK_FicheiroCGAValor, DTOV.FK_Pessoal, LFC.FK_Vencimento, TemVencimentoFF111, VariacaoRemuneracao, VariacaoQuota, VariacaoContribuicao, RemuneracaoAx, QuotaAx, ContribuicaoAx, LFC.FK_CodigoSituacao, LFC.Codigo_Movimento, LFC.Data_Efeito, LogUtilizadorIP)
                                    'abatimento dos dias/valor das férias feitas nos vencimentos a 111
                                    CheckRetificacaoValorFerias2FF(DTOV.FK_Pessoal, FF_111, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, VariacaoRemuneracao, LogUtilizadorIP)

                                ' Code "32" lines are only rectified. Their remuneration
                                ' difference is always 0, because the remuneration check covers
                                ' only "01" and "30".
                                Case "32"
                                    UtilCGA.RectificaVencimentoDiferencasFicheiroCGA(LFC.PK_FicheiroCGAValor, DTOV.FK_Pessoal, LFC.FK_Vencimento, TemVencimentoFF111, VariacaoRemuneracao, VariacaoQuota, VariacaoContribuicao, RemuneracaoAx, QuotaAx, ContribuicaoAx, LFC.FK_CodigoSituacao, LFC.Codigo_Movimento, LFC.Data_Efeito, LogUtilizadorIP)

                            End Select

                        End If

                    Next

                    ' The principal-rubric check runs once, after all CGA lines, and only if some
                    ' "01" line was rectified.
                    If RectificouAlgumValorVencimentoPrincipal Then
                        CheckRetificacaoValorRubricaPrincipal2FF(DTOV.FK_Pessoal, FF_111, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, LogUtilizadorIP)
                    End If

                    'corre codigo para transferir valores dos FF da adse de acordo com a variação já feita em 111.
                    Dim UtilADSE As New ADSEService
                    ' The same reconciliation is repeated for ADSE lines, covering discount and
                    ' contribution only.
                    Dim LIQADSE As List(Of DTOLinhaFicheiroADSE) = UtilADSE.CalculaValoresFicheiroADSE(IDEscola, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV.FK_Pessoal, False)

                    For Each LFC In LIQADSE

                        Dim VariacaoDesconto As Double = 0
                        Dim VariacaoContribuicao As Double = 0

                        '************verifica se o valor do desconto em 111 foi alterado. *************
                        If Arredonda(LFC.Desconto111_Valor + LFC.Desconto123_Valor + LFC.Desconto242_Valor, 2) <> LFC.Desconto_Final Then
                            VariacaoDesconto = Arredonda(LFC.Desconto_Final - Arredonda(LFC.Desconto111_Valor + LFC.Desconto123_Valor + LFC.Desconto242_Valor, 2), 2)
                        End If


                        '************verifica se o valor da contribuição em 111 foi alterado. *************
                        If Arredonda(LFC.Contrib111_Valor + LFC.Contrib123_Valor + LFC.Contrib242_Valor, 2) <> LFC.Contribuicao_Final Then
                            VariacaoContribuicao = Arredonda(LFC.Contribuicao_Final - Arredonda(LFC.Contrib111_Valor + LFC.Contrib123_Valor + LFC.Contrib242_Valor, 2), 2)
                        End If


                        If VariacaoDesconto <> 0 Or VariacaoContribuicao <> 0 Then
                            ' The report period is read as text: the first four characters are the
                            ' year and the next two are the month.
                            Dim AnoLinha As Integer = CInt(Mid(LFC.AnoMes_Reporte, 1, 4))
                            Dim MesLinha As Integer = CInt(Mid(LFC.AnoMes_Reporte, 5, 2))

                            ' The user name is cut to its first 50 characters before it is passed
                            ' on.
                            UtilADSE.RectificaVencimentoDiferencasFicheiroADSE(LFC.PK_LinhaFicheiroADSE, LFC.FK_Vencimento, VariacaoDesconto, VariacaoContribuicao, LFC.Tipo_Movimento, AnoLinha, MesLinha, Mid(Utilizador, 1, 50))
                        End If
                    Next

                    'corre o acerto dos desconotos do IRS dos meses anteriores.
                    If DTOV.Vencimentos_DadosFunc.Fonte_Financiamento = FFService.GetFF_111(DTOV.Ano_Vencimento) Then
                        ' Earlier months' supplementary IRS is adjusted only when the saved slip's
                        ' own source is 111.
                        UpdateVencimentoIRSSuplementarJaGravado(idVencimento, IDEscola, DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, LogUtilizadorIP, EscolaMultiM)
                    End If

                End If


            End If

        End If
        ' CALCULO E GRAVA AS PERCENTAGENS DE IRS USADAS.
        If DTOV.Vencimentos_DadosFunc.PK_Vencimento = 0 Then
            ' Accumulated IRS figures are written to the observations only for slips that were new
            ' when this call started. The check uses the DTO's PK, not the returned id.
            Dim IRSService As New IRSService

            Dim ValorIRSAcumulado As New List(Of Double)

            ' In the special year, months 11 and 12 use source filter 0, as do all later years.
            ' The other months of that year and all earlier years filter by the slip's own source.
            ' Supplementary IRS always filters by the slip's source.
            If DTOV.Ano_Vencimento = 2020 Then
                If {11, 12}.Contains(DTOV.Mes_Vencimento) Then
                    ValorIRSAcumulado = IRSService.GetIRSAcumulado(DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, 0)
                Else
                    ValorIRSAcumulado = IRSService.GetIRSAcumulado(DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV.Vencimentos_DadosFunc.Fonte_Financiamento)
                End If
            ElseIf DTOV.Ano_Vencimento > 2020 Then
                ValorIRSAcumulado = IRSService.GetIRSAcumulado(DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, 0)
            Else
                ValorIRSAcumulado = IRSService.GetIRSAcumulado(DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV.Vencimentos_DadosFunc.Fonte_Financiamento)
            End If

            Dim ValorIRSSUPLAcumulado = IRSService.GetIRSSuplAcumulado(DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV.Vencimentos_DadosFunc.Fonte_Financiamento)

            ' Index 0 of the accumulated list is the taxable base and index 1 the amount withheld.
            ' The supplementary amount at index 1 is added before rounding with Math.Round, which
            ' rounds midpoints to even by default.
            Dim IRSBaseAc As Double = Math.Round(ValorIRSAcumulado(0), 2)
            Dim IRSValorAc As Double = Math.Round(ValorIRSAcumulado(1) + ValorIRSSUPLAcumulado(1), 2)

            Dim ObservacoesAcumulado As String = DTOV.Vencimentos_DadosFunc.Observacoes_Vencimento

            ' Each non-zero figure is appended with a "; " separator, or starts the text when it
            ' is blank. Example: existing "X", base 1234.5 and amount 200 give "X; Tributável
            ' Acumulado IRS 1234.5€; Desconto Acumulado IRS 200€". CStr formats the numbers using
            ' the current culture.
            If IRSBaseAc <> 0 Then
                If Trim(ObservacoesAcumulado) = "" Then
                    ObservacoesAcumulado = "Tributável Acumulado IRS " + CStr(IRSBaseAc) + "€"
                Else
                    ObservacoesAcumulado = ObservacoesAcumulado + "; Tributável Acumulado IRS " + CStr(IRSBaseAc) + "€"
                End If
            End If

            If IRSValorAc <> 0 Then
                If Trim(ObservacoesAcumulado) = "" Then
                    ObservacoesAcumulado = "Desconto Acumulado IRS " + CStr(IRSValorAc) + "€"
                Else
                    ObservacoesAcumulado = ObservacoesAcumulado + "; Desconto Acumulado IRS " + CStr(IRSValorAc) + "€"
                End If
            End If

            If Trim(ObservacoesAcumulado) <> "" Then
                Dim UTIL As New UtilService
                ' The whole Observacoes column of the saved slip is overwritten with the built
                ' text, passed as a parameter.
                Dim SSQL = "UPDATE " & DALPESSOAL.Tables.Vencimento & " SET " & DALPESSOAL.Vencimento.Columns.Observacoes & " = @Texto WHERE (" & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = @ID)"

                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SSQL, SQL.Parameter("Texto", ObservacoesAcumulado), {SQL.Parameter("ID", idVencimento)})

            End If
        End If

        Return idVencimento

    End Function


#End Region


    ''' <summary>
    ''' Keeps a stored allowance row only if its FK_Abono appears in LVA, and deletes every other
    ''' row of the slip. An empty list deletes all of the slip's allowance rows, and repeated
    ''' FK_Abono values in the list have no extra effect.
    ''' </summary>
    Public Sub ApagaAbonosQueNaoSaoUSados(ByVal LVA As List(Of DTOVencimentoAbono), IDVencimento As Integer)
        Dim LCriterios As List(Of Integer) = New List(Of Integer)

        For Each AB As DTOVencimentoAbono In LVA
            LCriterios.Add(AB.FK_Abono)
        Next

        ' Only the key and allowance id columns are loaded, since nothing else is needed to decide
        ' each deletion.
        Dim ds = DALPESSOAL.DB.Select(DALPESSOAL.VencimentosAbono.Columns.Pk_VencimentoAbono, DALPESSOAL.VencimentosAbono.Columns.Fk_Abono).From(DALPESSOAL.VencimentosAbono.Schema).Where(DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento).IsEqualTo(IDVencimento).ExecuteDataSet()

        For Each row As System.Data.DataRow In ds.Tables(0).Rows
            If Not LCriterios.Contains(CInt(row("FK_Abono"))) Then
                ' Each row is deleted one at a time by its primary key.
                SubSonic.ActiveRecord(Of DALPESSOAL.VencimentosAbono).Delete(CInt(row("Pk_VencimentoAbono")))
            End If
        Next

    End Sub
End Class

End Namespace
