' Builds the list of deductions for one employee's pay record in a given year and month. When
' PKVencimento is 0, no stored pay record exists, so each deduction is calculated anew from the
' employee's configured deductions. The order is fixed: types 3, 33, 4 and 12 first, then IRS,
' then supplementary IRS, then every other configured type. Later calculations receive the list
' built so far. Otherwise the stored deduction rows of that pay record are read in catalogue
' order. Each row is wrapped in a DTO, and the detail records matching its TipoDesconto are
' attached.
Imports TalroZo.DALDTOs
Imports InovarDal.DALPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class VencimentosService

    ''' <summary>
    ''' Returns a new list, never Nothing. IDEscola and EscolaMultiM are passed on to the
    ''' calculators and gate some types. DataFimVencimento may be empty; when it is set, configured
    ''' deductions whose limit date falls before it are skipped. On the stored path only
    ''' PKVencimento and PKPessoal are used, and the remaining parameters are ignored.
    ''' </summary>
    Public Function DaVencimento_VencDescontos(ByVal IDEscola As Integer, ByVal PKVencimento As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer _
                                               , ByVal DTOVA As List(Of DTOVencimentoAbono), ByVal DTOVenc As DTOVencimento, ByVal LogUtilizadorIP As String, ByVal Docente As Boolean, ByVal EscolaMultiM As Boolean, ByVal IdVencimentoOpcional As Integer _
                                               , ByVal DataFimVencimento As String) As List(Of DTOVencimentoDesconto)
        ' On the compute path the order of Add calls sets the order of the result. On the stored
        ' path there is one item per stored row, and the list is empty when the pay record has no
        ' deduction rows.
        Dim lstDtoVencDesc As List(Of DTOVencimentoDesconto) = New List(Of DTOVencimentoDesconto)()
        ' DALPessoal serves both paths: it supplies the configured deductions when calculating,
        ' and the SS and CGA numbers when reading stored rows.
        Dim DALPessoal As PessoalService = New PessoalService()
        ' UtilGlobal is used only on the stored path, for TryGetValue defaults and month names.
        Dim UtilGlobal As UtilService = New UtilService()
        ' UtilVenc is used only on the compute path, to check whether the employee has further pay
        ' records in the same month.
        Dim UtilVenc As UtilVencimentosService = New UtilVencimentosService()

        ' Indice is only passed to CalculaDesconto_SS.
        Dim Indice As Double = DTOVenc.Vencimentos_DadosFunc.Indice_Vencimento
        ' A zero index is replaced by 1 so the SS calculation never receives 0. For example, 0
        ' becomes 1 and 0.5 stays 0.5.
        If Indice = 0 Then
            Indice = 1
        End If


        If PKVencimento = 0 Then
            'Nao existe vencimento
            Dim lstVencDescontoIRSRetroDetail As New List(Of DTOVencimentoDescontoIRSRetroDetail)
            Dim lstVencDescontoIRSSuplRetroDetail As New List(Of DTOVencimentoDescIRSRetroSuplDetail)
            ' All four conditions must hold: year 2013, month 11, a non-zero Vencimento_Horario,
            ' and an FK_Vinculo outside 4, 6, 7 and 12. For example, FK_Vinculo 5 with Horario 35
            ' in that month makes the call, while FK_Vinculo 6 does not.
            If Ano = 2013 And Mes = 11 And DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario <> 0 And Not {4, 6, 7, 12}.Contains(DTOVenc.Vencimentos_DadosFunc.FK_Vinculo) Then
                Dim dalAuxilios As New AuxiliosService()
                ' The two lists are passed by reference. The same lists are then handed to
                ' CalculaDesconto_IRS and CalculaDesconto_IRSSuplementar.
                dalAuxilios.CalculaDiferencasIRSNovembro2013(PKPessoal, Docente, DTOVenc.Vencimentos_DadosFunc.Fonte_Financiamento, IDEscola, lstVencDescontoIRSRetroDetail, lstVencDescontoIRSSuplRetroDetail)
            End If

            ' Fetched once and walked twice with complementary filters. Each configured deduction
            ' is therefore visited by exactly one of the two loops.
            Dim lstPessoalDescontos As List(Of DTOPessoalDescontos) = DALPessoal.DaListaPessoalDescontos(PKPessoal, True)

            ' The first pass handles only types 3, 33, 4 and 12. Their results are already in
            ' lstDtoVencDesc when the supplementary IRS and general deductions are calculated from
            ' that list.
            For Each PessoalDesconto As DTOPessoalDescontos In lstPessoalDescontos.Where(Function(x) {3, 33, 4, 12}.Contains(x.Tipo_Desconto))
                ' The limit check applies only when an end date is given and Data_Limite has more
                ' than 5 characters; a shorter Data_Limite means no limit. A limit one day before
                ' the end date skips the deduction, while a limit on the end date itself keeps it.
                If DataFimVencimento <> "" And PessoalDesconto.Data_Limite.Length > 5 Then
                    Dim data As Date = GLOBAL_.UtilService.CDateMinha(PessoalDesconto.Data_Limite)
                    Dim dataCalculo As Date = GLOBAL_.UtilService.CDateMinha(DataFimVencimento)
                    If data < dataCalculo Then
                        Continue For
                    End If
                End If
                ' Types 3 and 33 share the ADSE calculator, and the type code is passed so the
                ' callee can tell them apart.
                Select Case PessoalDesconto.Tipo_Desconto
                    Case 3, 33
                        lstDtoVencDesc.Add(CalculaDesconto_ADSE(PKVencimento, Ano, Mes, IDEscola, PKPessoal, DTOVA, DTOVenc, PessoalDesconto.Tipo_Desconto, False))
                    Case 4
                        ' CGA is the only one of the three calculators in this pass that receives
                        ' EscolaMultiM.
                        lstDtoVencDesc.Add(CalculaDesconto_CGA(IDEscola, PKPessoal, Ano, Mes, PKVencimento, DTOVA, DTOVenc, EscolaMultiM))
                    Case 12
                        ' SS receives the adjusted Indice along with the horario, base and Docente
                        ' values taken from the DTO.
                        lstDtoVencDesc.Add(CalculaDesconto_SS(IDEscola, PKPessoal, PKVencimento, Ano, Mes, DTOVA, DTOVenc.Vencimento_SFN, DTOVenc.Vencimento_RubricaPrincipal, DTOVenc.Vencimento_Parentalidade, DTOVenc.Vencimento_CessacaoFunc, DTOVenc, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, Indice, DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario, Docente))
                End Select
            Next
            ' IRS is added exactly once on this path, whether or not the employee has an IRS
            ' deduction configured. It receives the November 2013 retroactive detail list.
            lstDtoVencDesc.Add(CalculaDesconto_IRS(PKVencimento, IDEscola, PKPessoal, Ano, Mes, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario, DTOVA, DTOVenc.Vencimento_RubricaPrincipal, DTOVenc.Vencimento_SFN, DTOVenc.Vencimento_CessacaoFunc, lstVencDescontoIRSRetroDetail, DTOVenc.Vencimento_SubRefeicao, IdVencimentoOpcional, DTOVenc))
            ' Supplementary IRS applies only from 2013 through 2024 inclusive; 2012 and 2025 are
            ' both skipped. It receives lstDtoVencDesc, which holds the first-pass deductions and
            ' IRS at this point.
            If Ano >= 2013 AndAlso Ano < 2025 Then
                lstDtoVencDesc.Add(CalculaDesconto_IRSSuplementar(PKVencimento, IDEscola, PKPessoal, Ano, Mes, DTOVenc, lstDtoVencDesc, LogUtilizadorIP, lstVencDescontoIRSSuplRetroDetail, EscolaMultiM, False))
            End If

            ' The second pass covers every configured type not handled in the first pass.
            For Each PessoalDesconto As DTOPessoalDescontos In lstPessoalDescontos.Where(Function(x) Not {3, 33, 4, 12}.Contains(x.Tipo_Desconto))
                ' Types 80, 100, 110 and 120 are calculated only when EscolaMultiM is true.
                If Not EscolaMultiM AndAlso {80, 100, 110, 120}.Contains(PessoalDesconto.Tipo_Desconto) Then
                    Continue For
                End If
                ' Uses the same limit-date filter as the first pass.
                If DataFimVencimento <> "" And PessoalDesconto.Data_Limite.Length > 5 Then
                    Dim data As Date = GLOBAL_.UtilService.CDateMinha(PessoalDesconto.Data_Limite)
                    Dim dataCalculo As Date = GLOBAL_.UtilService.CDateMinha(DataFimVencimento)
                    If data < dataCalculo Then
                        Continue For
                    End If
                End If

                ' Type 9 and "V" entries are added only when CheckTemMaisVencimentos returns 0.
                ' All other entries are always calculated. The check queries again for each such
                ' deduction.
                Select Case PessoalDesconto.Tipo_Desconto
                    Case 9
                        'Casos Especiais Custas Judiciais e Salario Social depende da criação ou não alem dos vencimentos
                        If (UtilVenc.CheckTemMaisVencimentos(IDEscola, PKPessoal, Ano, Mes, 0) = 0) Then
                            ' CalculaDesconto_Geral may return Nothing, in which case nothing is
                            ' added. It also receives the list built so far, so it sees every
                            ' deduction added before it in this loop.
                            Dim VencDesc As DTOVencimentoDesconto = CalculaDesconto_Geral(PKVencimento, Ano, Mes, PKPessoal, PessoalDesconto.FK_Desconto, PessoalDesconto.PK_PessoalDesconto, DTOVA, DTOVenc, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, lstDtoVencDesc, 0)
                            If VencDesc IsNot Nothing Then
                                lstDtoVencDesc.Add(VencDesc)
                            End If
                        End If


                    ' Any Tipo_ValorPercentagem other than "V" skips the further-pay-records
                    ' check.
                    Case Else
                        If PessoalDesconto.Tipo_ValorPercentagem = "V" Then
                            If (UtilVenc.CheckTemMaisVencimentos(IDEscola, PKPessoal, Ano, Mes, 0) = 0) Then
                                Dim VencDesc As DTOVencimentoDesconto = CalculaDesconto_Geral(PKVencimento, Ano, Mes, PKPessoal, PessoalDesconto.FK_Desconto, PessoalDesconto.PK_PessoalDesconto, DTOVA, DTOVenc, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, lstDtoVencDesc, 0)
                                If VencDesc IsNot Nothing Then
                                    lstDtoVencDesc.Add(VencDesc)
                                End If
                            End If
                        Else
                            ' No guard applies here, so these deductions are calculated on every
                            ' pay record of the month.
                            Dim VencDesc As DTOVencimentoDesconto = CalculaDesconto_Geral(PKVencimento, Ano, Mes, PKPessoal, PessoalDesconto.FK_Desconto, PessoalDesconto.PK_PessoalDesconto, DTOVA, DTOVenc, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, lstDtoVencDesc, 0)
                            If VencDesc IsNot Nothing Then
                                lstDtoVencDesc.Add(VencDesc)
                            End If
                        End If

                End Select
            Next
        Else
            'Existe vencimento
            Dim dtsVencDesc As DataSet = DB.Select(
                VencimentosDesconto.Columns.Pk_VencimentoDesconto,
                VencimentosDesconto.Columns.Fk_Desconto,
                VencimentosDesconto.Columns.Valor,
                Desconto.Columns.DescontoX,
                Desconto.Columns.TipoDesconto,
                Desconto.Columns.Descricao,
                VencimentosDesconto.Columns.ValorDesc_MultiMoeda,
                VencimentosDesconto.Columns.ObsVencDesconto,
                VencimentosDesconto.Fk_PessoalDescontoColumn.QualifiedName,
                VencimentosDesconto.ValorIncidenciaDoDescontoColumn.QualifiedName,
                VencimentosDesconto.ValorDescontoDaEntidadeColumn.QualifiedName,
                VencimentosDesconto.Taxa_PtColumn.QualifiedName,
                VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName,
                VencimentosDesconto.DescontoVB_PtColumn.QualifiedName,
                VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName
                ).
                From(VencimentosDesconto.Schema).
                InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
                Where(VencimentosDesconto.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).
                OrderAsc(Desconto.Columns.Ordem).
                ExecuteDataSet()

            ' The query above joins each stored deduction with its catalogue entry for Desconto,
            ' Descricao and TipoDesconto, and orders the rows by the catalogue Ordem. That order
            ' becomes the order of the result.
            For Each RowVD As DataRow In dtsVencDesc.Tables(0).Rows
                ' The three rates are reset for every row, so they stay 0 unless the row is type
                ' 5.
                Dim TaxaParaRetro, TaxaDoVencimento, TaxaEfetivaMensalIR As Double
                TaxaParaRetro = 0.0 : TaxaDoVencimento = 0.0 : TaxaEfetivaMensalIR = 0.0
                If CInt(RowVD("TipoDesconto")) = 5 Then
                    ' The pay record is loaded to read the IRS rates stored on it.
                    Dim Vencimento As New Vencimento(PKVencimento)
                    TaxaParaRetro = Vencimento.TaxaIRSParaRetroactivo
                    TaxaDoVencimento = Vencimento.TaxaIRSVencimento

                    ' The effective monthly rate is nullable; when it is empty it stays 0.
                    If Vencimento.TaxaEfetivaMensalIRSHasValue Then
                        TaxaEfetivaMensalIR = Vencimento.TaxaEfetivaMensalIRS
                    End If
                End If

                ' Stays Nothing unless the row is type 5 and an IRS detail record exists for this
                ' pay record.
                Dim lstVencDescIRS As DTOVencimentoDescontoIRS = Nothing
                If CInt(RowVD("TipoDesconto")) = 5 Then
                    ' The record is looked up by Fk_Vencimento. IsNew being false means a stored
                    ' record was found.
                    Dim vdIR As VencimentosDescontosIR = New VencimentosDescontosIR(VencimentosDescontosIR.Columns.Fk_Vencimento, PKVencimento)
                    If Not vdIR.IsNew Then
                        ' Each local defaults to 0 or an empty string, so a null column reaches
                        ' the DTO as 0 or "".
                        Dim _FValorTributavelPensoes As Double = 0.00
                        Dim _FTaxaPensoes As Double = 0.00
                        Dim _FDescontoPensoes As Double = 0.00
                        Dim _AcertoRetroativos As Double = 0.00
                        Dim _AcertoRetroativosPensoes As Double = 0.00
                        Dim _FTributavelRescicao As Double = 0.00
                        Dim _FTaxaRescisao As Double = 0.00
                        Dim _FTotalRescisao As Double = 0.00
                        Dim _TributavelSubFerias As Double = 0.00
                        Dim _DescontoSubFerias As Double = 0.00
                        Dim _TaxaAplicadaSubFerias As Double = 0.00
                        Dim _TributavelSubNatal As Double = 0.00
                        Dim _DescontoSubNatal As Double = 0.00
                        Dim _TaxaAplicadaSubNatal As Double = 0.00
                        Dim _TributavelTrabSuplementar As Double = 0.00
                        Dim _DescontoTrabSuplementar As Double = 0.00
                        Dim _TaxaTrabSuplementar As Double
                        Dim _TributavelTrabSuplementarAA As Double = 0.00
                        Dim _DescontoTrabSuplementarAA As Double = 0.00
                        Dim _TaxaTrabSuplementarAA As Double = 0.00
                        Dim _CategoriaA23 As Double = 0.00
                        Dim _CategoriaA68Tributavel As Double = 0.00
                        Dim _CategoriaA68Desconto As Double = 0.00
                        Dim _CategoriaA68Taxa As Double = 0.00
                        Dim _FTaxaTributavel As String = ""
                        Dim _FTaxaFerias As String = ""
                        Dim _FTaxaNatal As String = ""
                        Dim _FTaxaPensoes_ As String = ""
                        Dim _FTaxaRescisao_ As String = ""
                        Dim _FTaxaTrabSupl As String = ""
                        Dim _FTaxaA68 As String = ""
                        Dim _FTaxaTributavelAA As String = ""
                        Dim _FTaxaTrabSuplAA As String = ""
                        Dim _TributavelFeriasAA As Double = 0.00
                        Dim _DescontoFeriasAA As Double = 0.00
                        Dim _TaxaAplicadaFeriasAA As Double = 0.00
                        Dim _FTaxaFeriasAA As String = ""
                        Dim _TributavelNatalAA As Double = 0.00
                        Dim _DescontoNatalAA As Double = 0.00
                        Dim _TaxaAplicadaNatalAA As Double = 0.00
                        Dim _FTaxaNatalAA As String = ""
                        Dim _TributavelPensoesAA As Double = 0.00
                        Dim _DescontoPensoesAA As Double = 0.00
                        Dim _TaxaAplicadaPensoesAA As Double = 0.00
                        Dim _FTaxaPensoesAA As String = ""
                        Dim _TributavelRescisaoAA As Double = 0.00
                        Dim _DescontoRescisaoAA As Double = 0.00
                        Dim _TaxaAplicadaRescisaoAA As Double = 0.00
                        Dim _FTaxaRescisaoAA As String = ""
                        Dim _TributavelA68AA As Double = 0.00
                        Dim _DescontoA68AA As Double = 0.00
                        Dim _TaxaAplicadaA68AA As Double = 0.00
                        Dim _FTaxaA68AA As String = ""
                        Dim _TributavelA23AA As Double = 0.00
                        Dim _TributavelCalculoIRSRetroativos As Double = 0.00

                        ' Each numeric field is copied only when its HasValue flag is set;
                        ' otherwise the default remains.
                        If vdIR.ValorTributavelPensoesHasValue Then _FValorTributavelPensoes = vdIR.ValorTributavelPensoes
                        If vdIR.TaxaAplicadaPensoesHasValue Then _FTaxaPensoes = vdIR.TaxaAplicadaPensoes
                        If vdIR.DescontoPensoesHasValue Then _FDescontoPensoes = vdIR.DescontoPensoes
                        If vdIR.AcertoRetroativosHasValue Then _AcertoRetroativos = vdIR.AcertoRetroativos
                        If vdIR.AcertoRetroativosPensoesHasValue Then _AcertoRetroativosPensoes = vdIR.AcertoRetroativosPensoes
                        If vdIR.TributavelRescicaoHasValue Then _FTributavelRescicao = vdIR.TributavelRescicao
                        If vdIR.TaxalRescicaoHasValue Then _FTaxaRescisao = vdIR.TaxalRescicao
                        If vdIR.TotalRescicaoHasValue Then _FTotalRescisao = vdIR.TotalRescicao
                        If vdIR.TributavelSubFeriasHasValue Then _TributavelSubFerias = vdIR.TributavelSubFerias
                        If vdIR.DescontoSubFeriasHasValue Then _DescontoSubFerias = vdIR.DescontoSubFerias
                        If vdIR.TaxaAplicadaSubFeriasHasValue Then _TaxaAplicadaSubFerias = vdIR.TaxaAplicadaSubFerias
                        If vdIR.TributavelSubNatalHasValue Then _TributavelSubNatal = vdIR.TributavelSubNatal
                        If vdIR.DescontoSubNatalHasValue Then _DescontoSubNatal = vdIR.DescontoSubNatal
                        If vdIR.TaxaAplicadaSubNatalHasValue Then _TaxaAplicadaSubNatal = vdIR.TaxaAplicadaSubNatal
                        If vdIR.TributavelTrabSuplementarHasValue Then _TributavelTrabSuplementar = vdIR.TributavelTrabSuplementar
                        If vdIR.DescontoTrabSuplementarHasValue Then _DescontoTrabSuplementar = vdIR.DescontoTrabSuplementar
                        If vdIR.TaxaTrabSuplementarHasValue Then _TaxaTrabSuplementar = vdIR.TaxaTrabSuplementar
                        If vdIR.TributavelTrabSuplementarAAHasValue Then _TributavelTrabSuplementarAA = vdIR.TributavelTrabSuplementarAA
                        If vdIR.DescontoTrabSuplementarAAHasValue Then _DescontoTrabSuplementarAA = vdIR.DescontoTrabSuplementarAA
                        If vdIR.TaxaTrabSuplementarAAHasValue Then _TaxaTrabSuplementarAA = vdIR.TaxaTrabSuplementarAA
                        If vdIR.CategoriaA23HasValue Then _CategoriaA23 = vdIR.CategoriaA23
                        If vdIR.CategoriaA68TributavelHasValue Then _CategoriaA68Tributavel = vdIR.CategoriaA68Tributavel
                        If vdIR.CategoriaA68DescontoHasValue Then _CategoriaA68Desconto = vdIR.CategoriaA68Desconto
                        If vdIR.CategoriaA68TaxaHasValue Then _CategoriaA68Taxa = vdIR.CategoriaA68Taxa

                        ' The F-prefixed text fields are tested against DBNull.Value instead of a
                        ' HasValue flag.
                        If vdIR.FTaxaTributavel IsNot DBNull.Value Then _FTaxaTributavel = vdIR.FTaxaTributavel
                        If vdIR.FTaxaFerias IsNot DBNull.Value Then _FTaxaFerias = vdIR.FTaxaFerias
                        If vdIR.FTaxaNatal IsNot DBNull.Value Then _FTaxaNatal = vdIR.FTaxaNatal
                        If vdIR.FTaxaPensoes IsNot DBNull.Value Then _FTaxaPensoes_ = vdIR.FTaxaPensoes
                        If vdIR.FTaxaRescisao IsNot DBNull.Value Then _FTaxaRescisao_ = vdIR.FTaxaRescisao
                        If vdIR.FTaxaTrabSupl IsNot DBNull.Value Then _FTaxaTrabSupl = vdIR.FTaxaTrabSupl
                        If vdIR.FTaxaA68 IsNot DBNull.Value Then _FTaxaA68 = vdIR.FTaxaA68
                        If vdIR.FTaxaTributavelAA IsNot DBNull.Value Then _FTaxaTributavelAA = vdIR.FTaxaTributavelAA
                        If vdIR.FTaxaTrabSuplAA IsNot DBNull.Value Then _FTaxaTrabSuplAA = vdIR.FTaxaTrabSuplAA
                        If vdIR.TributavelFeriasAAHasValue Then _TributavelFeriasAA = vdIR.TributavelFeriasAA
                        If vdIR.DescontoFeriasAAHasValue Then _DescontoFeriasAA = vdIR.DescontoFeriasAA
                        If vdIR.TaxaAplicadaFeriasAAHasValue Then _TaxaAplicadaFeriasAA = vdIR.TaxaAplicadaFeriasAA
                        If vdIR.FTaxaFeriasAA IsNot DBNull.Value Then _FTaxaFeriasAA = vdIR.FTaxaFeriasAA
                        If vdIR.TributavelNatalAAHasValue Then _TributavelNatalAA = vdIR.TributavelNatalAA
                        If vdIR.DescontoNatalAAHasValue Then _DescontoNatalAA = vdIR.DescontoNatalAA
                        If vdIR.TaxaAplicadaNatalAAHasValue Then _TaxaAplicadaNatalAA = vdIR.TaxaAplicadaNatalAA
                        If vdIR.FTaxaNatalAA IsNot DBNull.Value Then _FTaxaNatalAA = vdIR.FTaxaNatalAA
                        If vdIR.TributavelPensoesAAHasValue Then _TributavelPensoesAA = vdIR.TributavelPensoesAA
                        If vdIR.DescontoPensoesAAHasValue Then _DescontoPensoesAA = vdIR.DescontoPensoesAA
                        If vdIR.TaxaAplicadaPensoesAAHasValue Then _TaxaAplicadaPensoesAA = vdIR.TaxaAplicadaPensoesAA
                        If vdIR.FTaxaPensoesAA IsNot DBNull.Value Then _FTaxaPensoesAA = vdIR.FTaxaPensoesAA
                        If vdIR.TributavelRescisaoAAHasValue Then _TributavelRescisaoAA = vdIR.TributavelRescisaoAA
                        If vdIR.DescontoRescisaoAAHasValue Then _DescontoRescisaoAA = vdIR.DescontoRescisaoAA
                        If vdIR.TaxaAplicadaRescisaoAAHasValue Then _TaxaAplicadaRescisaoAA = vdIR.TaxaAplicadaRescisaoAA
                        If vdIR.FTaxaRescisaoAA IsNot DBNull.Value Then _FTaxaRescisaoAA = vdIR.FTaxaRescisaoAA
                        If vdIR.TributavelA68AAHasValue Then _TributavelA68AA = vdIR.TributavelA68AA
                        If vdIR.DescontoA68AAHasValue Then _DescontoA68AA = vdIR.DescontoA68AA
                        If vdIR.TaxaAplicadaA68AAHasValue Then _TaxaAplicadaA68AA = vdIR.TaxaAplicadaA68AA
                        If vdIR.FTaxaA68AA IsNot DBNull.Value Then _FTaxaA68AA = vdIR.FTaxaA68AA
                        If vdIR.TributavelA23AAHasValue Then _TributavelA23AA = vdIR.TributavelA23AA
                        If vdIR.TributavelCalculoIRSRetroativosHasValue Then
                            _TributavelCalculoIRSRetroativos = vdIR.TributavelCalculoIRSRetroativos
                        End If

                        'vencimentoDescontosIRSRetroDetail
                        Dim vencDescontoIRSRetroDetail = GetIRSRetroativoDetalhes(PKVencimento)

                        ' The corrente-ano and anos-anteriores values are passed straight from the
                        ' record without null handling. The constructor is positional, so the
                        ' argument order must match it exactly when fields are added or moved.
                        lstVencDescIRS = New DTOVencimentoDescontoIRS(vdIR.Pk_VencimentoDescontoIRS, PKVencimento, vdIR.ValorTributavelCorrenteAno, vdIR.TaxaAplicadaCorrenteAno, vdIR.DescontoCorrenteAno, _FValorTributavelPensoes, _FTaxaPensoes, _FDescontoPensoes, vdIR.ValorTributavelAnosAnteriores, vdIR.TaxaAplicadaAnosAnteriores, vdIR.DescontoAnosAnteriores, _AcertoRetroativos, _AcertoRetroativosPensoes, vencDescontoIRSRetroDetail, _FTributavelRescicao, _FTaxaRescisao, _FTotalRescisao, _TributavelSubFerias, _DescontoSubFerias, _TaxaAplicadaSubFerias, _TributavelSubNatal, _DescontoSubNatal, _TaxaAplicadaSubNatal, _TributavelTrabSuplementar, _DescontoTrabSuplementar, _TaxaTrabSuplementar, _TributavelTrabSuplementarAA, _DescontoTrabSuplementarAA, _TaxaTrabSuplementarAA, _CategoriaA23, _CategoriaA68Tributavel, _CategoriaA68Desconto, _CategoriaA68Taxa, _FTaxaTributavel, _FTaxaFerias, _FTaxaNatal, _FTaxaPensoes_, _FTaxaRescisao_, _FTaxaTrabSupl, _FTaxaA68, _FTaxaTributavelAA, _FTaxaTrabSuplAA, _TributavelFeriasAA, _DescontoFeriasAA, _TaxaAplicadaFeriasAA, _FTaxaFeriasAA, _TributavelNatalAA, _DescontoNatalAA, _TaxaAplicadaNatalAA, _FTaxaNatalAA, _TributavelPensoesAA, _DescontoPensoesAA, _TaxaAplicadaPensoesAA, _FTaxaPensoesAA, _TributavelRescisaoAA, _DescontoRescisaoAA, _TaxaAplicadaRescisaoAA, _FTaxaRescisaoAA, _TributavelA68AA, _DescontoA68AA, _TaxaAplicadaA68AA, _FTaxaA68AA, _TributavelA23AA, _TributavelCalculoIRSRetroativos)
                    End If
                End If

                ' Stays Nothing unless the row is type 555 and a supplementary IRS record exists
                ' for this pay record.
                Dim lstVencDescIRSSupl As DTOVencimentoDescIRSSuplementar = Nothing

                If CInt(RowVD("TipoDesconto")) = 555 Then
                    Dim vdIRSupl As VencimentosDescontosIRSSupl = New VencimentosDescontosIRSSupl(VencimentosDescontosIRSSupl.Columns.Fk_Vencimento, PKVencimento)
                    If Not vdIRSupl.IsNew Then
                        Dim _AcertoRetroativosAnosAnteriores As Double = 0.00
                        Dim _AcertoRetroativosFerias As Double = 0.00
                        Dim _AcertoRetroativosNatal As Double = 0.00
                        Dim _AcertoRetroativosPensoes As Double = 0.00
                        ' The record's AcertoRetroativos value is placed in the anos-anteriores
                        ' slot of the DTO.
                        If vdIRSupl.AcertoRetroativosHasValue Then _AcertoRetroativosAnosAnteriores = vdIRSupl.AcertoRetroativos
                        If vdIRSupl.AcertoRetroativosFeriasHasValue Then _AcertoRetroativosFerias = vdIRSupl.AcertoRetroativosFerias
                        If vdIRSupl.AcertoRetroativosNatalHasValue Then _AcertoRetroativosNatal = vdIRSupl.AcertoRetroativosNatal
                        If vdIRSupl.AcertoRetroativosPensoesHasValue Then _AcertoRetroativosPensoes = vdIRSupl.AcertoRetroativosPensoes

                        ' The retroactive detail lines for this pay record are attached to the
                        ' supplementary DTO.
                        Dim vencDescontoIRSSupRetroDetail As List(Of DTOVencimentoDescIRSRetroSuplDetail) = GetIRSSuplRetroativoDetalhes(PKVencimento)

                        ' Every nullable amount goes through TryGetValue with a default of 0, so
                        ' null columns become 0. The arguments are positional and must follow the
                        ' constructor's order.
                        lstVencDescIRSSupl = New DTOVencimentoDescIRSSuplementar(vdIRSupl.Pk_VencimentoDescontoIRSSupl, PKVencimento, UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorTributavel, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.TaxaAplicada, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorDesconto, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorTributavelFerias, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.TaxaAplicadaFerias, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorDescontoFerias, 0.0), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorTributavelNatal, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.TaxaAplicadaNatal, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorDescontoNatal, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorTributavelPensoes, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.TaxaAplicadaPensoes, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorDescontoPensoes, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorTributavelAnosAnteriores, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.TaxaAplicadaAnosAnteriores, 0.00), UtilGlobal.TryGetValue(Of Double)(vdIRSupl.ValorDescontoAnosAnteriores, 0.00), _AcertoRetroativosAnosAnteriores, _AcertoRetroativosFerias, _AcertoRetroativosNatal, _AcertoRetroativosPensoes, vencDescontoIRSSupRetroDetail)
                    End If
                End If

                ' Always created, so the DTO receives an empty list, not Nothing, for rows that
                ' are not ADSE.
                Dim lstVDSS As New List(Of DTOVencimentoDescontoADSE)()

                ' The detail query filters only by pay record, sorted by deduction year and then
                ' month. A type 3 row and a type 33 row on the same pay record therefore each
                ' receive all ADSE detail rows of that pay record.
                If CInt(RowVD("TipoDesconto")) = 3 Or CInt(RowVD("TipoDesconto")) = 33 Then
                    'ADSE DO FUNCIONARIO E DO CONJUGE
                    Dim dtsVD_ADSE As DataSet = DB.Select().
                        From(VencimentosDescontosADSE.Schema).
                        Where(VencimentosDescontosADSE.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).
                        OrderAsc(VencimentosDescontosADSE.Columns.AnoDesconto).
                        OrderAsc(VencimentosDescontosADSE.Columns.MesDesconto).
                        ExecuteDataSet

                    For Each RowVDADSE As DataRow In dtsVD_ADSE.Tables(0).Rows
                        ' Missing columns fall back to 0 or False through DataRows.Try. The month
                        ' name is derived from MesDesconto, which is 0 when absent.
                        lstVDSS.Add(New DTOVencimentoDescontoADSE(DataRows.Try(RowVDADSE, "PK_VencimentoDescontoADSE", 0), PKVencimento, DataRows.Try(Of Boolean)(RowVDADSE, "ADSEFacultativa", False), DataRows.Try(RowVDADSE, "TipoMovimento", 0), DataRows.Try(RowVDADSE, "AnoDesconto", 0), DataRows.Try(RowVDADSE, "MesDesconto", 0), UtilGlobal.DaNomeMes(DataRows.Try(RowVDADSE, "MesDesconto", 0), False), DataRows.Try(Of Double)(RowVDADSE, "Remuneracao", 0), DataRows.Try(Of Double)(RowVDADSE, "ValorDesconto", 0), DataRows.Try(Of Double)(RowVDADSE, "ValorEntidade", 0), DataRows.Try(Of Double)(RowVDADSE, "RemuneracaoEntidade", 0)))
                    Next
                End If

                ' Stays empty for rows that are not type 12.
                Dim lstVDSS_D As New List(Of DTOVencimentoDescontoSS)()

                If CInt(RowVD("TipoDesconto")) = 12 Then
                    'SEGURANCA SOCIAL
                    Dim numSS As String = DALPessoal.DaNumeroSS_CGA_ADSE(PKPessoal, 12)
                    ' The SS number is fetched with code 12, and the detail rows are sorted by
                    ' TipoRemuneracao.
                    Dim dtsVD_SS As DataSet = DB.Select().
                        From(VencimentosDescontosSegSocial.Schema).
                        Where(VencimentosDescontosSegSocial.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).
                        OrderAsc(VencimentosDescontosSegSocial.Columns.TipoRemuneracao).
                        ExecuteDataSet

                    For Each RowVDADSE As DataRow In dtsVD_SS.Tables(0).Rows
                        ' These fields are read straight from the row without DataRows.Try
                        ' defaults. The two empty strings fill constructor slots this path does
                        ' not load.
                        lstVDSS_D.Add(New DTOVencimentoDescontoSS(RowVDADSE("PK_VencimentoDescontoSegSocial"), PKVencimento, RowVDADSE("AnoMesReferencia"), numSS, "", "", RowVDADSE("NumeroDias"), RowVDADSE("SinalDias"), RowVDADSE("TipoRemuneracao"), RowVDADSE("ValorAbono"), RowVDADSE("SinalRemun"), RowVDADSE("TaxaAplicada"), RowVDADSE("ValorDesconto")))
                    Next
                End If

                ' Stays empty for rows that are not type 4.
                Dim lstVDCGA_D As New List(Of DTOVencimentoDescontoCGA)()

                If CInt(RowVD("TipoDesconto")) = 4 Then
                    'CAIXA GERAL DE APOSENTACOES
                    Dim numCGA As String = DALPessoal.DaNumeroSS_CGA_ADSE(PKPessoal, 4)
                    ' The CGA number is fetched with code 4. The join adds the situation Codigo,
                    ' which the query also sorts by.
                    Dim dtsVD_CGA As DataSet = DB.Select(
                        VencimentosDescontosCGA.Columns.Pk_VencimentoDescontoCGA,
                        VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA,
                        VencimentosDescontosCGA.Columns.CodigoMovimento,
                        VencimentosDescontosCGA.Columns.NumeroDias,
                        VencimentosDescontosCGA.Columns.CategoriaProfissional,
                        VencimentosDescontosCGA.Columns.CodigoMovimento,
                        VencimentosDescontosCGA.Columns.CodigoRegisto,
                        VencimentosDescontosCGA.Columns.DataEfeito,
                        VencimentosDescontosCGA.Columns.Desconto,
                        VencimentosDescontosCGA.Columns.EntidadePatronal,
                        VencimentosDescontosCGA.Columns.HorarioCompleto,
                        VencimentosDescontosCGA.Columns.HorarioParcial,
                        VencimentosDescontosCGA.Columns.NivelVencimento,
                        VencimentosDescontosCGA.Columns.InseriuRegistoManual,
                        VencimentosDescontosCGA.Columns.NumeroPrestacao,
                        VencimentosDescontosCGA.Columns.Remuneracao,
                        VencimentosDescontosCGA.Columns.TotalPrestacoes,
                        CodigosSituacaoCGA.Columns.Codigo).
                        From(VencimentosDescontosCGA.Schema).
                        InnerJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn).
                        Where(VencimentosDescontosCGA.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).
                        OrderAsc(CodigosSituacaoCGA.Columns.Codigo).
                        ExecuteDataSet

                    For Each RowVDCGA As DataRow In dtsVD_CGA.Tables(0).Rows
                        ' A null DataEfeito becomes an empty string before it is passed to the
                        ' DTO.
                        Dim DataEfeito As String = ""
                        If Not RowVDCGA("DataEfeito") Is DBNull.Value Then
                            DataEfeito = RowVDCGA("DataEfeito")
                        End If

                        ' Every other column is read through DataRows.Try with a 0, "" or False
                        ' default.
                        lstVDCGA_D.Add(New DTOVencimentoDescontoCGA(DataRows.Try(RowVDCGA, "PK_VencimentoDescontoCGA", 0), PKVencimento, numCGA, DataRows.Try(RowVDCGA, "FK_CodigoSituacaoCGA", 0), DataRows.Try(Of String)(RowVDCGA, "Codigo", ""), DataRows.Try(RowVDCGA, "CodigoMovimento", 0), DataRows.Try(Of Double)(RowVDCGA, "NumeroDias", 0), DataRows.Try(Of String)(RowVDCGA, "CategoriaProfissional", ""), DataRows.Try(Of Double)(RowVDCGA, "HorarioParcial", 0), DataRows.Try(Of Double)(RowVDCGA, "HorarioCompleto", 0), DataRows.Try(Of Double)(RowVDCGA, "NivelVencimento", 0), DataRows.Try(Of Double)(RowVDCGA, "Remuneracao", 0), DataRows.Try(Of Double)(RowVDCGA, "Desconto", 0), DataRows.Try(Of Double)(RowVDCGA, "EntidadePatronal", 0), DataEfeito, DataRows.Try(RowVDCGA, "NumeroPrestacao", 0), DataRows.Try(RowVDCGA, "TotalPrestacoes", 0), DataRows.Try(Of Boolean)(RowVDCGA, "InseriuRegistoManual", False), DataRows.Try(Of String)(RowVDCGA, "CodigoRegisto", "")))
                    Next
                    ' The comparer re-sorts the loaded rows, so the final order is the comparer's
                    ' order, not the SQL order by Codigo.
                    lstVDCGA_D.Sort(New ComparadorDTODescontosCGA())
                End If
                ' There is one DTO per stored row. Detail lists that do not match the row's type
                ' are empty, the IRS objects are Nothing, and the rates are 0.
                lstDtoVencDesc.Add(New DTOVencimentoDesconto(RowVD("PK_vencimentoDesconto"), PKVencimento, RowVD("FK_Desconto"), RowVD("Desconto"), RowVD("Descricao"), RowVD("TipoDesconto"), RowVD("Valor"),
                                             TaxaParaRetro, TaxaDoVencimento, TaxaEfetivaMensalIR, lstVDSS, lstVencDescIRS, lstVencDescIRSSupl, lstVDSS_D, lstVDCGA_D, DataRows.Try(Of Double)(RowVD, "ValorDesc_MultiMoeda", 0), DataRows.Try(Of String)(RowVD, "ObsVencDesconto", ""), DataRows.Try(RowVD, "Fk_PessoalDesconto", 0),
                                             DataRows.Try(Of Double)(RowVD, "ValorIncidenciaDoDesconto", 0), DataRows.Try(Of Double)(RowVD, "ValorDescontoDaEntidade", 0), DataRows.Try(Of Double)(RowVD, "Taxa_PT", 0), DataRows.Try(Of Double)(RowVD, "IncidenciaVB_PT", 0), DataRows.Try(Of Double)(RowVD, "DescontoVB_PT", 0), DataRows.Try(Of Double)(RowVD, "DescontoEntidadeVB_PT", 0)))
            Next

        End If



        ' Returns the calculated deductions when PKVencimento was 0, or the stored deductions
        ' otherwise.
        Return lstDtoVencDesc
    End Function

End Class
End Namespace
