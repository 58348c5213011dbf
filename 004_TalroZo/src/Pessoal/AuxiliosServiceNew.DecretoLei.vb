' Recalculates stored monthly salary records for a batch of employees by turning positive monthly
' differences into retroactive amounts, then refreshing deductions and totals before saving.
' UpdateVencimentos_DL10B2020 loads the month's salary rows once and rebuilds each employee's
' salary DTO through VencimentosService. It rewrites the retroactive rows and the main earnings
' line, then passes the DTO to ActualizaDescontos_DL10B2020, which recomputes each deduction line
' in place. ActualizaDescontos_RecalculoValorFixo_V2 uses the same per-deduction dispatch, but
' flags choose which deduction kinds are recomputed. It also uses
' CheckLinhasSSParaUnir_RecalculoVenc_V2 to subtract one reference-period social-security line
' from another and drop it. Every method changes the DTO it receives, and only
' UpdateVencimentos_DL10B2020 saves it.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared.Enums

Namespace Pessoal
    Partial Public Class AuxiliosServiceNew

        ''' <summary>
        ''' Processes each LVenc entry that points to an existing salary of the given Ano and Mes.
        ''' An entry is skipped without saving when it has no target, no matching row, a rebuilt DTO
        ''' for a different salary, or no main earnings line. When PBar is given, it receives one
        ''' report per entry, including skipped ones.
        ''' </summary>
        Public Sub UpdateVencimentos_DL10B2020(LVenc As List(Of DALDTOsPESSOAL.DTORecalculoVencimento), Ano As Int32, Mes As Int32, UtilizadorLOG As String, Optional PBar As MilaLia.Core.Shared.ProgressReporter = Nothing)

            Dim S_Vencimentos As New VencimentosService
            Dim S_Venc_Util As New UtilVencimentosService
            Dim TGL_srv As New TabelasGeraisService

            ' The label is used as the save description and, upper-cased, as the log category; the
            ' Ano check switches it to the alternative label for one year.
            Dim NOME As String = "Auxilio Recalculo VENC DL10-B/2020"
            If Ano = 2021 Then NOME = "Auxilio Recalculo VENC DL10/2021"

            Dim UsaMultiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda
            Dim vencTotalLinhas = LVenc.Count
            If PBar IsNot Nothing Then
                ' The range ends one above the count because reports start at 1; with 3 entries
                ' the bar spans 1 to 4 and reports 1, 2 and 3 with text such as "(1 de 3)".
                PBar.SetMinMax(1, vencTotalLinhas + 1)
            End If
            Dim vencActualIndex As Integer = 1
            Dim SQLQuery As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade "
            SQLQuery += "FROM Vencimentos  "
            SQLQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) "
            ' A single query fetches every salary row of the month, so each entry is matched in
            ' memory instead of by a query per employee.
            Dim DT_Venc_DB = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQLQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            For Each VencIndiv In LVenc
                If PBar IsNot Nothing Then
                    PBar.ReportProgress(vencActualIndex, VencIndiv._Processo & " - " & VencIndiv._Nome & " (" & vencActualIndex & " de " & vencTotalLinhas & ")")
                End If
                ' The index is incremented before the skip checks, so the progress position stays
                ' in step with the list even for skipped entries.
                vencActualIndex += 1

                If VencIndiv._FKVencimentoParaCorrigir = 0 Then Continue For

                ' DataTable.Select takes a filter expression on the primary key; the key is an
                ' integer, so it is concatenated directly into the expression.
                Dim r = DT_Venc_DB.Select("PK_Vencimento = " & VencIndiv._FKVencimentoParaCorrigir & "")
                If r Is Nothing OrElse r.Count = 0 Then Continue For

                Dim OutrosListaDescontsPessoal = New PessoalService().GetListaPessoalDescontos_NaoNormais(VencIndiv._FKPessoal)

                ' The financing source, activity and weekly schedule come from the stored row and
                ' default to 0 when missing, so the rebuilt DTO uses the same allocation as the
                ' saved salary.
                Dim FKFonteFin As Int32 = r(0).Try("FonteFinanciamento", 0)
                Dim FKActividade As Int32 = r(0).Try("Actividade", 0)
                Dim HorarioSemanal As Double = r(0).Try("HorarioSemanal", 0.0)

                Dim DOCENTE As Boolean = Trim(VencIndiv._Docente) = "S"

                ' Rebuilds the full salary DTO for the employee, passing the key of the salary to
                ' correct; the remaining literal arguments are fixed for this recalculation.
                Dim DTOVenc As DALDTOs.DTOVencimento = S_Vencimentos.DaVencimentoFuncionario(1, VencIndiv._FKPessoal,
                                                                                             Ano, Mes, FKFonteFin, FKActividade, HorarioSemanal, True, "",
                                                                                             VencIndiv._FKVencimentoParaCorrigir, "", UsaMultiMoeda, -1, False, 0, "", False)

                ' Guards against the rebuild returning a different salary from the one requested;
                ' in that case nothing is changed or saved.
                If DTOVenc.Vencimentos_DadosFunc.PK_Vencimento <> VencIndiv._FKVencimentoParaCorrigir Then
                    Continue For
                End If

                'RetroActivos de Julho / Agosto / Setmbro ------------
                For Each RetroLinha In (From x In DTOVenc.Vencimento_RubricaPrincipal.Tabela_Retroactivos Where {1, 2, 3}.Contains(x.Mes_Retroactivo)).ToList
                    ' The retro month number is matched against _NumeroMes in the entry's month
                    ' list. Retro rows for months other than 1 to 3 never reach this point and
                    ' keep their stored values, but they still count in the totals below.
                    Dim MesRetroActivo As Int32 = RetroLinha.Mes_Retroactivo
                    Dim LinhaDT = VencIndiv._ListaMeses.FirstOrDefault(Function(v) v._NumeroMes = MesRetroActivo)

                    'Só interessam as linhas com Diferença Positiva
                    If LinhaDT Is Nothing OrElse LinhaDT._ValorDiferenca <= 0 Then Continue For

                    Dim DiferencaVenc As Double = LinhaDT._ValorDiferenca
                    ' The positive difference replaces the retro row's fixed value.
                    RetroLinha.Valor_Fixo = DiferencaVenc

                    ' The IRS rate is looked up on the month's original salary plus the
                    ' difference, rounded to 2 decimals, so the rate reflects the corrected
                    ' monthly amount.
                    Dim TaxaIRS As Double = S_Venc_Util.DaTaxaIRSFuncionario(VencIndiv._FKPessoal, False, Ano, Arredonda(RetroLinha.Vencimento_Mes + DiferencaVenc, 2))
                    ' The tax due on the corrected month uses precision 0 with Arredonda, unlike
                    ' the precision 2 used for money totals.
                    Dim ValorIRS As Double = Arredonda((RetroLinha.Vencimento_Mes + DiferencaVenc) * TaxaIRS, 0)

                    RetroLinha.Total_RetroactivoMes = Arredonda(DiferencaVenc, 2)
                    If DiferencaVenc <> 0 Then
                        If RetroLinha.Vencimento_Mes <> 0 Then
                            RetroLinha.IRS_ADescontar = ValorIRS
                            ' Worked example: Vencimento_Mes 1000, difference 50 and rate 0.1 give
                            ' ValorIRS 105; with IRS_Descontado 100, IRS_Diferenca becomes 5.
                            RetroLinha.IRS_Diferenca = Arredonda(ValorIRS - RetroLinha.IRS_Descontado, 0)
                        Else
                            If DiferencaVenc >= 0 Then
                                RetroLinha.IRS_ADescontar = ValorIRS
                                RetroLinha.IRS_Diferenca = Arredonda(ValorIRS - RetroLinha.IRS_Descontado, 0)
                            Else
                                RetroLinha.IRS_ADescontar = 0
                                RetroLinha.IRS_Diferenca = 0
                            End If
                        End If
                    Else
                        RetroLinha.IRS_ADescontar = 0
                        RetroLinha.IRS_Diferenca = 0
                    End If
                Next

                'soma dos retroactivos 
                Dim TosybeNiaactivos As Double = 0
                Dim TotalDiferencaIRS As Double = 0
                ' The sums cover every retro row, not only the rewritten ones, so the amounts of
                ' untouched rows stay part of Total_Retroactivos and Total_DiferencaIRS.
                For Each LinhaRetro In DTOVenc.Vencimento_RubricaPrincipal.Tabela_Retroactivos
                    TosybeNiaactivos += LinhaRetro.Total_RetroactivoMes
                    TotalDiferencaIRS += LinhaRetro.IRS_Diferenca
                Next

                Dim RetroTotal As Double = Arredonda(TosybeNiaactivos, 2)
                Dim DifIRSTotal As Double = Arredonda(TotalDiferencaIRS, 2)

                ' These totals are stored on the main heading before the abono and deductions are
                ' recomputed, because the deduction calculators receive the DTO and its
                ' Vencimento_RubricaPrincipal.
                DTOVenc.Vencimento_RubricaPrincipal.Total_Retroactivos = RetroTotal
                DTOVenc.Vencimento_RubricaPrincipal.Total_DiferencaIRS = DifIRSTotal

                'Diferenca vencimento Jan a Jun
                Dim VALORDIFNORMAL As Double = Arredonda(DTOVenc.Vencimento_RubricaPrincipal.Valor_Processar + DTOVenc.Vencimento_RubricaPrincipal.Total_Retroactivos, 2)
                ' The first non-retroactive abono with Tipo_Abono 1 receives Valor_Processar plus
                ' the new retro total; for example, 900 to process and 150 of retro give 1050. If
                ' no such line exists, the entry is skipped and nothing is saved.
                Dim LINHAVENC As DTOVencimentoAbono = (From x In DTOVenc.Vencimentos_Abonos Where x.Abono_Retroactivo = False AndAlso x.Tipo_Abono = 1).FirstOrDefault
                If LINHAVENC Is Nothing Then Continue For
                LINHAVENC.Valor_Abono = VALORDIFNORMAL

                'ataulizar       IRS RETRO PROPRIAMENTE DITO  (_LdtoRetroIRSDetalhes)
                ActualizaDescontos_DL10B2020(DTOVenc, VencIndiv._FKVencimentoParaCorrigir, VencIndiv._FKPessoal, DOCENTE, Ano, Mes, UsaMultiMoeda, OutrosListaDescontsPessoal)

                ' The totals are summed only after ActualizaDescontos_DL10B2020 has rewritten the
                ' deduction values, so Total_Descontos and Total_Receber reflect the recalculated
                ' deductions.
                Dim TotalAbonos As Double = 0
                For Each linha In DTOVenc.Vencimentos_Abonos
                    TotalAbonos += linha.Valor_Abono
                Next

                Dim TotalDescontos As Double = 0
                For Each linha In DTOVenc.Vencimentos_Descontos
                    TotalDescontos += linha.Valor_Desconto
                Next

                ' Each total is rounded to 2 decimals, and the net is abonos minus descontos; for
                ' example, 1050 and 300 give 750.
                DTOVenc.Vencimentos_DadosFunc.Total_Abonos = Arredonda(TotalAbonos, 2)
                DTOVenc.Vencimentos_DadosFunc.Total_Descontos = Arredonda(TotalDescontos, 2)
                DTOVenc.Vencimentos_DadosFunc.Total_Receber = Arredonda(TotalAbonos - TotalDescontos, 2)

                ' Saves the modified DTO under the label NOME; the log entry that follows records
                ' the salary key and the employee name.
                S_Vencimentos.SaveVencimento(1, NOME, DOCENTE, True, DTOVenc, False, UtilizadorLOG, UsaMultiMoeda, False, "", False, 0)

                TGL_srv.SaveRegistoLOG(Ano, UCase(NOME), "Recalculou_vencimento_PK:" & VencIndiv._FKVencimentoParaCorrigir & " ## Nome:" & VencIndiv._Nome & "", Nothing, UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Recomputes every deduction line of DTOV in place with the VencimentosService calculator
        ''' chosen by Tipo_Desconto; lines of any other type go through CalculaDesconto_Geral. This
        ''' method does not save the results.
        ''' </summary>
        Private Sub ActualizaDescontos_DL10B2020(DTOV As DALDTOs.DTOVencimento, PKVencimento As Integer, FKPessoal As Integer, Docente As Boolean,
                                    AnoVenc As Int32, MesVenc As Int32, EscolaMultiMoeda As Boolean, ListaOutrosDescontosPessoal As List(Of DTOPessoalDescontos))
            Dim S_Vencimentos As New VencimentosService
            ' A zero full schedule is replaced by 1 before it is passed to CalculaDesconto_SS.
            Dim HC As Double = DTOV.Vencimentos_DadosFunc.Horario_Completo
            If HC = 0 Then HC = 1

            ' Counts occurrences per FK_Desconto: the first line of a discount gets 0, the next
            ' gets 1, and so on, so two lines with the same FK_Desconto pass 0 and then 1 to
            ' CalculaDesconto_Geral.
            Dim ContagemPorDesconto As New Dictionary(Of Int32, Int32)
            Dim ListaDescontosNaoNormais As List(Of Int32) = {-1}.ToList

            Dim FILTERDATA As String = ""
            ' Builds the first day of the salary month as dd-MM-yyyy text with a padded month, so
            ' month 7 gives "01-07-" followed by the year. A month above 12 leaves the text empty,
            ' which turns off the expiry check below.
            If MesVenc <= 12 Then FILTERDATA = "01-" & If(MesVenc < 10, "0", "") & MesVenc & "-" & AnoVenc

            ' These lists are declared outside the loop, so a later IRS line without its own retro
            ' details reuses the list taken from an earlier line; otherwise an empty list is
            ' passed.
            Dim ListaRetroactivosDuplicada As List(Of DTOVencimentoDescontoIRSRetroDetail) = New List(Of DTOVencimentoDescontoIRSRetroDetail)
            Dim ListaRetroactivosDuplicadaSuplementar As New List(Of DTOVencimentoDescIRSRetroSuplDetail)
            If DTOV.Vencimentos_Descontos IsNot Nothing AndAlso DTOV.Vencimentos_Descontos.Count > 0 Then
                'saltar linhas de PENHORA (por causa da query com TOP para impedir cálculo de penhoras inferiores)
                For Each LinhaPenhora In DTOV.Vencimentos_Descontos
                    ' These lines are zeroed before any calculator runs, so later calculations,
                    ' which receive the whole deduction list, see them as 0.
                    If LinhaPenhora.Tipo_Desconto = 9 Then LinhaPenhora.Valor_Desconto = 0
                Next
            End If

            For Each LinhaDesc In DTOV.Vencimentos_Descontos
                Dim R As DALDTOs.DTOVencimentoDesconto = Nothing
                Select Case LinhaDesc.Tipo_Desconto
                    Case 3, 33
                        ' Types 3 and 33 share the ADSE calculator, which receives the type to
                        ' tell them apart; the returned detail DTO replaces the line's own.
                        R = S_Vencimentos.CalculaDesconto_ADSE(PKVencimento, AnoVenc, MesVenc, 1, FKPessoal, DTOV.Vencimentos_Abonos, DTOV, LinhaDesc.Tipo_Desconto, False)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.DTO_DescADSE = R.DTO_DescADSE

                    Case 4
                        R = S_Vencimentos.CalculaDesconto_CGA(1, FKPessoal, AnoVenc, MesVenc, PKVencimento, DTOV.Vencimentos_Abonos, DTOV, EscolaMultiMoeda)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.DTO_DescCGA = R.DTO_DescCGA

                    Case 5
                        ' Existing retro IRS details are fed back into the IRS calculator so the
                        ' recomputation keeps them; the result then replaces the detail DTO and
                        ' both rates.
                        If LinhaDesc.DTO_DescIRS._LdtoRetroIRSDetalhes IsNot Nothing Then ListaRetroactivosDuplicada = LinhaDesc.DTO_DescIRS._LdtoRetroIRSDetalhes
                        R = S_Vencimentos.CalculaDesconto_IRS(PKVencimento, 1, FKPessoal, AnoVenc, MesVenc, DTOV.Vencimentos_DadosFunc.Vencimentos_Base, DTOV.Vencimentos_DadosFunc.Vencimento_Horario,
                    DTOV.Vencimentos_Abonos, DTOV.Vencimento_RubricaPrincipal, DTOV.Vencimento_SFN, DTOV.Vencimento_CessacaoFunc, ListaRetroactivosDuplicada, DTOV.Vencimento_SubRefeicao, 0, DTOV)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.TaxaIRS_Retroactivo = R.TaxaIRS_Retroactivo
                        LinhaDesc.TaxaIRS_Vencimento = R.TaxaIRS_Vencimento
                        LinhaDesc.DTO_DescIRS = R.DTO_DescIRS

                    Case 555
                        ' The supplementary IRS line follows the same reuse pattern, and its
                        ' calculator also receives the deduction list as it stands at this point
                        ' in the loop, with earlier lines already updated.
                        If LinhaDesc.DTO_DescIRSSuplementar._LDTOIRSRetroDetail IsNot Nothing Then ListaRetroactivosDuplicadaSuplementar = LinhaDesc.DTO_DescIRSSuplementar._LDTOIRSRetroDetail
                        R = S_Vencimentos.CalculaDesconto_IRSSuplementar(PKVencimento, 1, FKPessoal, AnoVenc, MesVenc, DTOV, DTOV.Vencimentos_Descontos,
                                                                         "", ListaRetroactivosDuplicadaSuplementar, EscolaMultiMoeda, False)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.DTO_DescIRSSuplementar = R.DTO_DescIRSSuplementar

                    Case 12
                        ' This call receives HC, Vencimento_Horario twice, and the DTO's SFN, main
                        ' heading, parental and termination sections.
                        R = S_Vencimentos.CalculaDesconto_SS(1, FKPessoal, PKVencimento, AnoVenc, MesVenc, DTOV.Vencimentos_Abonos, DTOV.Vencimento_SFN, DTOV.Vencimento_RubricaPrincipal, DTOV.Vencimento_Parentalidade, DTOV.Vencimento_CessacaoFunc, DTOV, DTOV.Vencimentos_DadosFunc.Vencimento_Horario, HC, DTOV.Vencimentos_DadosFunc.Vencimento_Horario, Docente)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.DTO_DescSS = R.DTO_DescSS


                    Case Else
                        ' The counter is updated before the expiry check, so a line later dropped
                        ' by Exit Select still uses up an occurrence index.
                        If ContagemPorDesconto.ContainsKey(LinhaDesc.FK_Desconto) = False Then
                            ContagemPorDesconto.Add(LinhaDesc.FK_Desconto, 0)
                        Else
                            ContagemPorDesconto(LinhaDesc.FK_Desconto) += 1
                        End If

                        Dim FKDescontoActual As Int32 = LinhaDesc.FK_Desconto

                        Dim OutroDescPessoal As DTOPessoalDescontos = Nothing
                        ' A line tied to a specific employee discount is matched by that key;
                        ' otherwise the first employee discount with the same FK_Desconto is used.
                        If LinhaDesc._FKPessoalDesconto > 0 Then
                            Dim IndexNaoNormalFuncionario As Int32 = LinhaDesc._FKPessoalDesconto
                            OutroDescPessoal = ListaOutrosDescontosPessoal.Find(Function(x) x.PK_PessoalDesconto = IndexNaoNormalFuncionario)
                        Else
                            OutroDescPessoal = ListaOutrosDescontosPessoal.Find(Function(x) x.FK_Desconto = FKDescontoActual)
                        End If

                        If OutroDescPessoal IsNot Nothing Then

                            ' Data_Limite text longer than five characters is parsed with
                            ' CDateMinha. If it falls before the first day of the salary month,
                            ' the line keeps its current value and is not recalculated.
                            If FILTERDATA <> "" And OutroDescPessoal.Data_Limite.Length > 5 Then
                                Dim DTLIMITE As Date = CDateMinha(OutroDescPessoal.Data_Limite)
                                Dim DTFILTER As Date = CDateMinha(FILTERDATA)
                                If DTLIMITE.Date < DTFILTER.Date Then
                                    Exit Select
                                End If
                            End If

                            ListaDescontosNaoNormais.Add(OutroDescPessoal.PK_PessoalDesconto)
                        End If

                        ' CalculaDesconto_Geral receives this FK_Desconto's occurrence index. A
                        ' Nothing result leaves the stored value unchanged, apart from type 9
                        ' lines, which stay at 0.
                        R = S_Vencimentos.CalculaDesconto_Geral(PKVencimento, AnoVenc, MesVenc, FKPessoal, LinhaDesc.FK_Desconto, LinhaDesc._FKPessoalDesconto, DTOV.Vencimentos_Abonos, DTOV, DTOV.Vencimentos_DadosFunc.Vencimentos_Base, DTOV.Vencimentos_Descontos, ContagemPorDesconto(LinhaDesc.FK_Desconto))
                        If R IsNot Nothing Then
                            LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        ElseIf LinhaDesc.Tipo_Desconto = 9 Then
                            LinhaDesc.Valor_Desconto = 0
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Runs the same per-line recalculation as ActualizaDescontos_DL10B2020, but recomputes
        ''' each deduction kind only when its flag is set; a line whose kind is switched off keeps
        ''' its stored value. It also adds extra taxable income when IRS is off and removes the
        ''' reference-period SS line from the SS result.
        ''' </summary>
        Private Sub ActualizaDescontos_RecalculoValorFixo_V2(DTOV As DALDTOs.DTOVencimento, PKVencimento As Integer, FKPessoal As Integer,
        Docente As Boolean, AnoVenc As Int32, MesVenc As Int32, EscolaMultiMoeda As Boolean, DescADSE As Boolean, DescIRS As Boolean, ValorTributavelIRSParaAdicionar As Double,
        DescCGA As Boolean, DescSS As Boolean, DescPenhoras As Boolean, DescDescontosPercentag As Boolean, ListaOutrosDescontosPessoal As List(Of DTOPessoalDescontos),
        AnoMesRefParaRetroSS As String)
            Dim S_Vencimentos As New VencimentosService
            Dim HC As Double = DTOV.Vencimentos_DadosFunc.Horario_Completo
            If HC = 0 Then HC = 1

            Dim ContagemPorDesconto As New Dictionary(Of Int32, Int32)
            Dim ListaDescontosNaoNormais As List(Of Int32) = {-1}.ToList

            Dim FILTERDATA As String = ""
            If MesVenc <= 12 Then FILTERDATA = "01-" & If(MesVenc < 10, "0", "") & MesVenc & "-" & AnoVenc

            Dim ListaRetroactivosDuplicada As List(Of DTOVencimentoDescontoIRSRetroDetail) = New List(Of DTOVencimentoDescontoIRSRetroDetail)
            Dim ListaRetroactivosDuplicadaSuplementar As New List(Of DTOVencimentoDescIRSRetroSuplDetail)
            If DTOV.Vencimentos_Descontos IsNot Nothing AndAlso DTOV.Vencimentos_Descontos.Count > 0 Then
                'saltar linhas de PENHORA (por causa da query com TOP para impedir cálculo de penhoras inferiores)
                For Each LinhaPenhora In DTOV.Vencimentos_Descontos
                    ' Type 9 lines are zeroed here, and by the fallback at the end, only when
                    ' DescPenhoras is set.
                    If LinhaPenhora.Tipo_Desconto = 9 AndAlso DescPenhoras = True Then LinhaPenhora.Valor_Desconto = 0
                Next
            End If

            For Each LinhaDesc In DTOV.Vencimentos_Descontos
                Dim R As DALDTOs.DTOVencimentoDesconto = Nothing
                Select Case LinhaDesc.Tipo_Desconto
                    Case 3, 33
                        If DescADSE = True Then
                            R = S_Vencimentos.CalculaDesconto_ADSE(PKVencimento, AnoVenc, MesVenc, 1, FKPessoal, DTOV.Vencimentos_Abonos, DTOV, LinhaDesc.Tipo_Desconto, False)
                            LinhaDesc.Valor_Desconto = R.Valor_Desconto
                            LinhaDesc.DTO_DescADSE = R.DTO_DescADSE
                        End If

                    Case 4
                        If DescCGA = True Then
                            R = S_Vencimentos.CalculaDesconto_CGA(1, FKPessoal, AnoVenc, MesVenc, PKVencimento, DTOV.Vencimentos_Abonos, DTOV, EscolaMultiMoeda)
                            LinhaDesc.Valor_Desconto = R.Valor_Desconto
                            LinhaDesc.DTO_DescCGA = R.DTO_DescCGA
                        End If

                    Case 5
                        ' With IRS switched off, the line is not recalculated; instead
                        ' ValorTributavelIRSParaAdicionar is added to the yearly taxable amount,
                        ' rounded to 2 decimals, so 12000 plus 500 gives 12500.
                        If DescIRS = False Then
                            If ValorTributavelIRSParaAdicionar <> 0 Then
                                LinhaDesc.DTO_DescIRS.Tributavel_Ano = Arredonda(LinhaDesc.DTO_DescIRS.Tributavel_Ano + ValorTributavelIRSParaAdicionar, 2)
                            End If
                            Continue For
                        End If

                        If LinhaDesc.DTO_DescIRS._LdtoRetroIRSDetalhes IsNot Nothing Then ListaRetroactivosDuplicada = LinhaDesc.DTO_DescIRS._LdtoRetroIRSDetalhes
                        R = S_Vencimentos.CalculaDesconto_IRS(PKVencimento, 1, FKPessoal, AnoVenc, MesVenc, DTOV.Vencimentos_DadosFunc.Vencimentos_Base, DTOV.Vencimentos_DadosFunc.Vencimento_Horario,
                    DTOV.Vencimentos_Abonos, DTOV.Vencimento_RubricaPrincipal, DTOV.Vencimento_SFN, DTOV.Vencimento_CessacaoFunc, ListaRetroactivosDuplicada, DTOV.Vencimento_SubRefeicao, 0, DTOV)
                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.TaxaIRS_Retroactivo = R.TaxaIRS_Retroactivo
                        LinhaDesc.TaxaIRS_Vencimento = R.TaxaIRS_Vencimento
                        LinhaDesc.DTO_DescIRS = R.DTO_DescIRS

                    Case 555
                        If DescIRS = True Then
                            If LinhaDesc.DTO_DescIRSSuplementar._LDTOIRSRetroDetail IsNot Nothing Then ListaRetroactivosDuplicadaSuplementar = LinhaDesc.DTO_DescIRSSuplementar._LDTOIRSRetroDetail
                            R = S_Vencimentos.CalculaDesconto_IRSSuplementar(PKVencimento, 1, FKPessoal, AnoVenc, MesVenc, DTOV, DTOV.Vencimentos_Descontos,
                                                                             "", ListaRetroactivosDuplicadaSuplementar, EscolaMultiMoeda, False)
                            LinhaDesc.Valor_Desconto = R.Valor_Desconto
                            LinhaDesc.DTO_DescIRSSuplementar = R.DTO_DescIRSSuplementar
                        End If

                    Case 12
                        ' When DescSS is off, Continue For moves on and the line keeps its stored
                        ' value.
                        If DescSS = False Then Continue For

                        R = S_Vencimentos.CalculaDesconto_SS(1, FKPessoal, PKVencimento, AnoVenc, MesVenc, DTOV.Vencimentos_Abonos, DTOV.Vencimento_SFN, DTOV.Vencimento_RubricaPrincipal, DTOV.Vencimento_Parentalidade, DTOV.Vencimento_CessacaoFunc, DTOV, DTOV.Vencimentos_DadosFunc.Vencimento_Horario, HC, DTOV.Vencimentos_DadosFunc.Vencimento_Horario, Docente)

                        ' This runs on the fresh result before it is stored, so the stored SS
                        ' detail already has the reference-period line taken out.
                        CheckLinhasSSParaUnir_RecalculoVenc_V2(R.DTO_DescSS, AnoMesRefParaRetroSS)

                        LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        LinhaDesc.DTO_DescSS = R.DTO_DescSS

                    Case Else

                        'fazer apenas descontos em percentagem
                        If DescDescontosPercentag = True AndAlso LinhaDesc.Tipo_Desconto <> 9 Then
                            If LinhaDesc._FKPessoalDesconto > 0 Then
                                Dim oPF As New DALPESSOAL.PessoalDesconto(LinhaDesc._FKPessoalDesconto)
                                If oPF.TipoValorPercent <> "P" Then
                                    Exit Select
                                End If
                            Else
                                Dim ExemploTabelaDesconto As New DALPESSOAL.Desconto(LinhaDesc.FK_Desconto)
                                If ExemploTabelaDesconto.DescontaValorPercent <> "P" Then
                                    Exit Select
                                End If
                            End If
                        End If

                        ' Lines dropped by the percentage filter leave before this point and use
                        ' up no occurrence index, unlike lines dropped later by the expiry check.
                        If ContagemPorDesconto.ContainsKey(LinhaDesc.FK_Desconto) = False Then
                            ContagemPorDesconto.Add(LinhaDesc.FK_Desconto, 0)
                        Else
                            ContagemPorDesconto(LinhaDesc.FK_Desconto) += 1
                        End If

                        Dim FKDescontoActual As Int32 = LinhaDesc.FK_Desconto

                        Dim OutroDescPessoal As DTOPessoalDescontos = Nothing
                        If LinhaDesc._FKPessoalDesconto > 0 Then
                            Dim IndexNaoNormalFuncionario As Int32 = LinhaDesc._FKPessoalDesconto
                            OutroDescPessoal = ListaOutrosDescontosPessoal.Find(Function(x) x.PK_PessoalDesconto = IndexNaoNormalFuncionario)
                        Else
                            OutroDescPessoal = ListaOutrosDescontosPessoal.Find(Function(x) x.FK_Desconto = FKDescontoActual)
                        End If

                        If OutroDescPessoal IsNot Nothing Then

                            If FILTERDATA <> "" And OutroDescPessoal.Data_Limite.Length > 5 Then
                                Dim DTLIMITE As Date = CDateMinha(OutroDescPessoal.Data_Limite)
                                Dim DTFILTER As Date = CDateMinha(FILTERDATA)
                                If DTLIMITE.Date < DTFILTER.Date Then
                                    Exit Select
                                End If
                            End If

                            ListaDescontosNaoNormais.Add(OutroDescPessoal.PK_PessoalDesconto)
                        End If

                        R = S_Vencimentos.CalculaDesconto_Geral(PKVencimento, AnoVenc, MesVenc, FKPessoal, LinhaDesc.FK_Desconto, LinhaDesc._FKPessoalDesconto, DTOV.Vencimentos_Abonos, DTOV, DTOV.Vencimentos_DadosFunc.Vencimentos_Base, DTOV.Vencimentos_Descontos, ContagemPorDesconto(LinhaDesc.FK_Desconto))
                        If R IsNot Nothing Then
                            LinhaDesc.Valor_Desconto = R.Valor_Desconto
                        ElseIf LinhaDesc.Tipo_Desconto = 9 AndAlso DescPenhoras = True Then
                            LinhaDesc.Valor_Desconto = 0
                        End If

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Finds the first SS line whose AnoMes_Referencia equals AnoMesRef and the first line with
        ''' any other reference. It subtracts the former's abono and discount from the latter and
        ''' then removes the former; if either line is missing, the list is left unchanged.
        ''' </summary>
        Private Sub CheckLinhasSSParaUnir_RecalculoVenc_V2(ByRef LDTO_SS As List(Of DALDTOs.DTOVencimentoDescontoSS), AnoMesRef As String)

            Dim AnoMesRefRecup As String = AnoMesRef

            Dim LinhaRecup = (From x In LDTO_SS Where x.AnoMes_Referencia = AnoMesRefRecup).FirstOrDefault
            If LinhaRecup Is Nothing Then Exit Sub

            Dim LinhaOrigin = (From x In LDTO_SS Where x.AnoMes_Referencia <> AnoMesRefRecup).FirstOrDefault
            If LinhaOrigin Is Nothing Then Exit Sub

            ' For example, an origin line of 1500 and 165 against a reference line of 200 and 22
            ' leaves the origin at 1300 and 143.
            LinhaOrigin.Valor_Abono -= LinhaRecup.Valor_Abono
            LinhaOrigin.Valor_Desconto -= LinhaRecup.Valor_Desconto

            ' The removal changes the list that was passed in, so the caller's DTO_DescSS loses
            ' the line.
            LDTO_SS.Remove(LinhaRecup)

        End Sub


    End Class
End Namespace
