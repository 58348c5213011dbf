' Recalculates each employee's monthly pay over a month range in one year and reports, month by
' month, how a recalculated pay result differs from a reference one. Payslip rows are read once
' for the whole period, grouped by employee, and walked month by month. Each row is computed twice
' through VencimentosService.DaVencimentoFuncionario, and both results have their allowances
' pruned and adjusted the same way. The recalculated copy then takes optional meal-allowance,
' extra-hour and percentage corrections, and is totalled against the reference. Progress goes to
' an optional ProgressReporter, and one DTORecalculoVencimento per employee collects the monthly
' lines.
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_

Namespace Pessoal
    Partial Public Class AuxiliosServiceNew

        ''' <summary>
        ''' Recalcula os vencimentos dos funcionários no período indicado e devolve as diferenças por mês
        ''' </summary>
        ''' <returns>Retorna lista de objetos (DTORecalculoVencimento) com os dados do recálculo</returns>
        Public Function Recalcula_Vencimentos(IDEscola As Integer, Ano As Integer, MesInico As Integer, MesFim As Integer, MesParaCorrecao As Integer,
                                              TipoDocenteNDocente As String, VerificaDiferencaPeloTotalAbonos As Boolean, CorrigirSubRef As Boolean,
                                              TipoLog As String, PBar As MilaLia.Core.[Shared].ProgressReporter, LTiposAbonosAplicaPercentagem As List(Of Integer),
                                              PercentagemAumento As Double, VerificarApenasVencJaCorrigidos As Boolean, PKPessoalParaCalculo As Integer, NIFEscola As String, ValorFixoAumentoSR As Double) As List(Of DTORecalculoVencimento)
            ' Holds one entry per employee who produced at least one month line, in the order
            ' employees are first met in the name-ordered query.
            Dim ResultadoFinal As New List(Of DTORecalculoVencimento)()
            Dim VencimentosService As New VencimentosService
            Dim utilVencService As New UtilVencimentosService
            ' Read once and passed to every later helper call, so all employees and months are
            ' computed under the same multi-currency setting.
            Dim isEscolaMultiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()


            ' The default log label depends on the year. A non-empty TipoLog replaces it, and the
            ' label chosen selects which payslips count as already corrected.
            Dim TipoLog_Auxilio = "Auxilio Recalculo VENC DL10-B/2020"
            If Ano = 2021 Then
                TipoLog_Auxilio = "Auxilio Recalculo VENC DL10/2021"
            End If

            If TipoLog <> "" Then TipoLog_Auxilio = TipoLog

            ' Meal-allowance daily value for the correction month, computed once and reused for
            ' every employee when no fixed increase is given.
            Dim valorSR_Ano = utilVencService.DaValorSubsidoRefeicao(IDEscola, Ano, MesParaCorrecao, 0, isEscolaMultiMoeda)

            Dim ListaFK_Vencimentos_Corrigidos As New List(Of Integer)
            ' The corrected-payslip list is loaded only in batch mode (PKPessoalParaCalculo = 0).
            ' For a single employee it stays empty, so the VerificarApenasVencJaCorrigidos skip
            ' below can never fire.
            If PKPessoalParaCalculo = 0 Then ListaFK_Vencimentos_Corrigidos = New AuxiliosService().GetFKVencimentoParaRecalcularVenc(Ano, MesParaCorrecao, TipoLog_Auxilio)

            ' Period query: every payslip in the year whose month lies between MesInico and MesFim
            ' inclusive, joined to the employee for name, number and teaching flag. Ordering by
            ' name sets the order of progress and results.
            Dim SQL = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, HorarioCompleto, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC, Mes "
            SQL &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            SQL &= "WHERE (Ano = @Ano) AND (Mes BETWEEN @MesInico AND @MesFim) "
            ' The teaching filter and the single-employee filter are appended only when used. Both
            ' parameters are still always passed to the query.
            If TipoDocenteNDocente <> "" Then SQL &= "AND (Pessoal.Docente = @TipoDocenteNDocente) "
            If PKPessoalParaCalculo <> 0 Then SQL &= "AND (FK_Pessoal = @PKPessoalParaCalculo) "
            SQL &= "ORDER BY Pessoal.Nome "
            Dim dtVencimentosPeriodos = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter("Ano", Ano), Parameter("MesInico", MesInico),
                                   Parameter("MesFim", MesFim), Parameter("TipoDocenteNDocente", TipoDocenteNDocente), Parameter("PKPessoalParaCalculo", PKPessoalParaCalculo))

            ' Distinct employee keys keep first-appearance order, so employees come out
            ' alphabetically by name.
            Dim ListaFuncionariosEmVenc = dtVencimentosPeriodos.ColumnAsList("FK_Pessoal").Distinct.ToList
            Dim totalFuncionarios = ListaFuncionariosEmVenc.Count
            ' The range runs from 1 to count+1 and n starts at 1, so the last report lands on
            ' totalFuncionarios and never exceeds the maximum. Example: 40 employees gives a range
            ' of 1–41 with reports 1 to 40.
            If PBar IsNot Nothing Then PBar.SetMinMax(1, totalFuncionarios + 1)
            Dim n = 1

            ' Second query: each employee's payslip in MesParaCorrecao, used only to find the key
            ' stored on the result and checked against the corrected list.
            SQL = "SELECT PK_Vencimento, FK_Pessoal "
            SQL &= "FROM Vencimentos "
            SQL &= "WHERE (Ano = @Ano) AND (Mes = @MesParaCorrecao) "
            If PKPessoalParaCalculo <> 0 Then SQL &= "AND (FK_Pessoal = @PKPessoalParaCalculo) "
            Dim dtVencimentoParaCalculo = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter("Ano", Ano), Parameter("MesParaCorrecao", MesParaCorrecao), Parameter("PKPessoalParaCalculo", PKPessoalParaCalculo))

            For Each PK_Funcionario In ListaFuncionariosEmVenc
                Dim ListaMeses_Recalculados As New List(Of DTORecalculoVencimento_Mes)

                ' The period query produced this employee's key, so drVenc always has at least one
                ' row. Name, number and teaching flag come from the first row.
                Dim drVenc = dtVencimentosPeriodos.Select($"FK_Pessoal = {PK_Funcionario}")
                Dim TemDocente As String = drVenc(0).Try("Docente", "")
                Dim Nome_Func As String = drVenc(0).Try("Nome", "")
                Dim NumProc As Integer = drVenc(0).Try("NumProc", 0)

                Dim PK_Venc_ParaCalculo As Integer = 0
                If PBar IsNot Nothing Then PBar.ReportProgress(n, $"{NumProc} - {Nome_Func} ({n} de {totalFuncionarios})")
                n += 1

                ' Employees with no payslip in the correction month keep PK_Venc_ParaCalculo = 0.
                ' The result still keeps them, and the corrected-list check cannot exclude them.
                Dim drVencCorrecao = dtVencimentoParaCalculo.Select($"FK_Pessoal = {PK_Funcionario}")
                If drVencCorrecao IsNot Nothing AndAlso drVencCorrecao.Count > 0 Then PK_Venc_ParaCalculo = drVencCorrecao(0).Try("PK_Vencimento", 0)

                ' Progress has already been reported for this employee, so the bar advances even
                ' when the employee is skipped.
                If VerificarApenasVencJaCorrigidos Then
                    If PK_Venc_ParaCalculo > 0 AndAlso ListaFK_Vencimentos_Corrigidos.Contains(PK_Venc_ParaCalculo) Then
                        Continue For
                    End If
                End If

                ' A month with no row for the employee yields no line. A month with several rows
                ' (for example, different funding sources) yields one line per row.
                For Mes_ = MesInico To MesFim
                    Dim dr = dtVencimentosPeriodos.Select($"FK_Pessoal = {PK_Funcionario} AND Mes = {Mes_}", "Mes ASC")
                    For Each dRow In dr
                        Dim FK_FonteFin = dRow.Try("FonteFinanciamento", 0)
                        Dim IDX_Activ = dRow.Try("Actividade", 0)
                        Dim Hor_Sem = dRow.Try("HorarioSemanal", 0.0)
                        Dim Hor_Compl = dRow.Try("HorarioCompleto", 0.0)
                        Dim FK_Vencimento = dRow.Try("PK_Vencimento", 0)
                        Dim ExibirDS = Trim(TemDocente) = "S"

                        ' Reference calculation: positive payslip key and -1 as the last hours
                        ' argument. Every later difference is measured against this result.
                        Dim vencimentoFunc_SD = VencimentosService.DaVencimentoFuncionario(1, PK_Funcionario, Ano, Mes_,
                                                      FK_FonteFin, IDX_Activ, Hor_Sem, True, "", FK_Vencimento, "", isEscolaMultiMoeda, -1, False, 0, NIFEscola, False)

                        ' Recalculated version: identical arguments except the payslip key is
                        ' negated and the complete-hours value from the row is passed. How those
                        ' two differences change the result is decided inside
                        ' DaVencimentoFuncionario.
                        Dim vencimentoFunc = VencimentosService.DaVencimentoFuncionario(1, PK_Funcionario, Ano, Mes_,
                                                      FK_FonteFin, IDX_Activ, Hor_Sem, True, "", -1 * FK_Vencimento, "", isEscolaMultiMoeda, Hor_Compl, False, 0, NIFEscola, False)

                        ' A type-9 deduction present only in the reference is copied into the
                        ' recalculated result, so both carry it. Totals are then adjusted by hand.
                        ' Example: deductions 300.00 and net 1500.00 with a 50.00 deduction become
                        ' 350.00 and 1450.00.
                        If vencimentoFunc_SD.Vencimentos_Descontos.Exists(Function(x) x.Tipo_Desconto = 9) AndAlso
                            Not vencimentoFunc.Vencimentos_Descontos.Exists(Function(x) x.Tipo_Desconto = 9) Then
                            Dim descSFN = vencimentoFunc_SD.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 9)
                            vencimentoFunc.Vencimentos_Descontos.Add(descSFN)

                            vencimentoFunc.Vencimentos_DadosFunc.Total_Descontos = UtilService.Arredonda(vencimentoFunc.Vencimentos_DadosFunc.Total_Descontos + descSFN.Valor_Desconto, 2)

                            vencimentoFunc.Vencimentos_DadosFunc.Total_Receber = UtilService.Arredonda(vencimentoFunc.Vencimentos_DadosFunc.Total_Receber - descSFN.Valor_Desconto, 2)
                        End If

                        'Verificar abonos Retroactivos
                        Dim abonosRetroactivos = vencimentoFunc_SD.Vencimentos_Abonos.Where(Function(x) x.Abono_Retroactivo).ToList()
                        ' Matching is by FK_Abono, name and value, so any other reference
                        ' allowance identical in all three to a retroactive one is removed as
                        ' well.
                        If abonosRetroactivos.Count > 0 Then
                            vencimentoFunc_SD.Vencimentos_Abonos.RemoveAll(Function(x) abonosRetroactivos.Any(Function(y) y.FK_Abono = x.FK_Abono AndAlso y.Nome_Abono = x.Nome_Abono AndAlso y.Valor_Abono = x.Valor_Abono))
                        End If

                        ' Type-8 allowances are dropped from the reference only, using the same
                        ' three-field match.
                        Dim abonosTipo8 = vencimentoFunc_SD.Vencimentos_Abonos.Where(Function(x) x.Tipo_Abono = 8).ToList()
                        If abonosTipo8.Count > 0 Then
                            vencimentoFunc_SD.Vencimentos_Abonos.RemoveAll(Function(x) abonosTipo8.Any(Function(y) y.FK_Abono = x.FK_Abono AndAlso y.Nome_Abono = x.Nome_Abono AndAlso y.Valor_Abono = x.Valor_Abono))
                        End If

                        ' Allowances of types 3 and 33 are removed from the reference in every
                        ' month except 6 and 11. The recalculated copy is pruned later by the type
                        ' whitelist unless those types are passed in
                        ' LTiposAbonosAplicaPercentagem.
                        If Not {6, 11}.Contains(Mes_) Then
                            'Remover Subsidio de Férias
                            Dim abonosSubsidioFerias = vencimentoFunc_SD.Vencimentos_Abonos.Where(Function(x) {3, 33}.Contains(x.Tipo_Abono)).ToList()
                            If abonosSubsidioFerias.Count > 0 Then
                                vencimentoFunc_SD.Vencimentos_Abonos.RemoveAll(Function(x) abonosSubsidioFerias.Any(Function(y) y.FK_Abono = x.FK_Abono AndAlso y.Nome_Abono = x.Nome_Abono AndAlso y.Valor_Abono = x.Valor_Abono))
                            End If
                        End If

                        ' Both reductions change the reference allowance object in place and only
                        ' when its value is at least the total. Example: a type-1 allowance of
                        ' 1200.00 with Total_RF 200.00 becomes 1000.00. If none is large enough,
                        ' nothing changes.
                        If vencimentoFunc_SD.Vencimento_SFN IsNot Nothing Then
                            'Verificar se SFN é diferente para Novembro/Dezembro e os outros meses do ano
                            Dim TotalRF As Double = vencimentoFunc_SD.Vencimento_SFN.Total_RF
                            If TotalRF > 0 Then
                                Dim abonoReciboFerias = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = 1 AndAlso x.Valor_Abono >= TotalRF)
                                If abonoReciboFerias IsNot Nothing Then
                                    abonoReciboFerias.Valor_Abono = UtilService.Arredonda(abonoReciboFerias.Valor_Abono - TotalRF, 2)
                                End If
                            End If
                            'Caso exista SFN para Novembro/Dezembro o valor da rubrica 'Recibo Ferias' está associada à ND140 ou
                            'tem que ser subtraido ao resultado do SFN nos meses de Novembro/Dezembro
                            Dim TotalRN As Double = vencimentoFunc_SD.Vencimento_SFN.Total_RN
                            If TotalRN > 0 Then
                                ' Same rule for Total_RN against the first allowance coded ND140
                                ' or D90.
                                Dim abonoND140D90 = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) {"ND140", "D90"}.Contains(x.Codigo_Abono) AndAlso x.Valor_Abono >= TotalRN)
                                If abonoND140D90 IsNot Nothing Then
                                    abonoND140D90.Valor_Abono = UtilService.Arredonda(abonoND140D90.Valor_Abono - TotalRN, 2)
                                End If
                            End If
                        End If

                        ' Allowance types that take part in the comparison. It is rebuilt for
                        ' every row, so adding the percentage types cannot pile up across months.
                        Dim ListaTipoAbonos_Calculo = {1, 2, 4, 5, 21, 22}.ToList

                        If LTiposAbonosAplicaPercentagem.Count > 0 Then ListaTipoAbonos_Calculo.AddRange(LTiposAbonosAplicaPercentagem)

                        Dim ListaTipoAbono As List(Of Integer) = vencimentoFunc_SD.Vencimentos_Abonos.Select(Function(x) x.Tipo_Abono).Distinct.ToList()
                        ListaTipoAbono.AddRange(vencimentoFunc.Vencimentos_Abonos.Select(Function(x) x.Tipo_Abono).Distinct.ToList())

                        ' Every allowance type seen in either result that is not whitelisted is
                        ' removed from both sides. Only whitelisted types reach the totals and
                        ' differences below.
                        For Each Tipo_Abono In ListaTipoAbono.Distinct
                            If ListaTipoAbonos_Calculo.Contains(Tipo_Abono) Then Continue For

                            Dim tipoAbonoRemover = Tipo_Abono

                            If vencimentoFunc_SD.Vencimentos_Abonos.Exists(Function(x) x.Tipo_Abono = tipoAbonoRemover) Then
                                vencimentoFunc_SD.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = tipoAbonoRemover)
                            End If

                            If vencimentoFunc.Vencimentos_Abonos.Exists(Function(x) x.Tipo_Abono = tipoAbonoRemover) Then
                                vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = tipoAbonoRemover)
                            End If

                        Next

                        'Verificar se ND140 ou D90 existem e então atualizar antes do calculo das horas extra
                        Dim ListaND140_D90 As List(Of String) = New String() {"ND140", "D90"}.ToList
                        ' When the reference has an ND140 or D90 allowance, all type-1 allowances
                        ' are removed from the recalculated copy and the reference object itself
                        ' is added. If both codes exist, both are added.
                        For Each codigoRubrica In ListaND140_D90
                            If vencimentoFunc_SD.Vencimentos_Abonos.Exists(Function(x) x.Codigo_Abono = codigoRubrica) Then
                                Dim abonoEspecial = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Codigo_Abono = codigoRubrica)
                                vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(y) y.Tipo_Abono = 1)
                                vencimentoFunc.Vencimentos_Abonos.Add(abonoEspecial)
                            End If
                        Next

                        ' In month 1, type-5 allowances are dropped from both sides. The
                        ' extra-hours block below also requires a month after 1, so it never runs
                        ' then.
                        If Mes_ = 1 Then
                            If vencimentoFunc_SD.Vencimentos_Abonos.Exists(Function(x) x.Tipo_Abono = 5) Then

                                vencimentoFunc_SD.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = 5)

                            End If

                            If vencimentoFunc.Vencimentos_Abonos.Exists(Function(x) x.Tipo_Abono = 5) Then

                                vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = 5)

                            End If
                        End If

                        Dim ValorHorasExtras As Double = 0
                        ' Runs only when the reference has extra-hour data and a positive,
                        ' non-retroactive type-5 allowance. Otherwise ValorHorasExtras stays 0.
                        If Mes_ > 1 AndAlso vencimentoFunc_SD.Vencimento_HorasExtra IsNot Nothing Then

                            Dim abonoIncompletude = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = 5 And
                                                                                                         Not x.Abono_Retroactivo)
                            If abonoIncompletude IsNot Nothing AndAlso abonoIncompletude.Valor_Abono > 0 Then
                                Dim ValorHoraExtra As Double = 0
                                ' Weekly hours default to 35. When weekly and complete schedules
                                ' differ and weekly is positive, the value is scaled as 35 ×
                                ' weekly / 22. Example: weekly 11 gives 17.5.
                                Dim HorarioSemanalEfeito As Double = 35

                                If vencimentoFunc_SD.Vencimentos_DadosFunc.Horario_Semanal <> vencimentoFunc_SD.Vencimentos_DadosFunc.Horario_Completo AndAlso
                                    vencimentoFunc_SD.Vencimentos_DadosFunc.Horario_Semanal > 0 Then
                                    HorarioSemanalEfeito = 35 * vencimentoFunc_SD.Vencimentos_DadosFunc.Horario_Semanal / 22
                                End If

                                ' Hourly rate = monthly Vencimento_Horario × 12 / (52 × weekly
                                ' hours), rounded to 2 places. Example: 1000.00 at 35 hours gives
                                ' 12000 / 1820 = 6.59, and at 17.5 hours gives 13.19.
                                ValorHoraExtra = UtilService.Arredonda((vencimentoFunc.Vencimentos_DadosFunc.Vencimento_Horario * 12) / (52 * HorarioSemanalEfeito), 2)

                                'Buscar as percentagens das horas Extras
                                Dim TempValor As Double = 0
                                With vencimentoFunc_SD.Vencimento_HorasExtra

                                    ' Each band counts only when its coefficient, hours and stored
                                    ' value are all positive. The rate comes from the recalculated
                                    ' salary, while coefficients and hours come from the reference
                                    ' data.
                                    If .Coef1_D > 0 AndAlso .Hora1_D > 0 AndAlso .Valor1_D > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef1_D, .Hora1_D)
                                    End If
                                    If .Coef2_D > 0 AndAlso .Hora2_D > 0 AndAlso .Valor2_D > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef2_D, .Hora2_D)
                                    End If

                                    If .Coef1_N > 0 AndAlso .Hora1_N > 0 AndAlso .Valor1_N > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef1_N, .Hora1_N)
                                    End If
                                    If .Coef2_N > 0 AndAlso .Hora2_N > 0 AndAlso .Valor2_N > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef2_N, .Hora2_N)
                                    End If

                                    'Horas Extras 1 DL/2018 - horário Nocturno passamos a ter Horário Nocturno
                                    If .Coef1_D > 0 AndAlso ._Horas1DL > 0 AndAlso ._Valor1DL > 0 Then
                                        ' The extra-hour bands reuse the day coefficients Coef1_D
                                        ' and Coef2_D, and the night bands below reuse Coef1_N and
                                        ' Coef2_N.
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef1_D, ._Horas1DL)
                                    End If
                                    If .Coef2_D > 0 AndAlso ._Horas2DL > 0 AndAlso ._Valor2DL > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef2_D, ._Horas2DL)
                                    End If

                                    If .Coef1_N > 0 AndAlso ._Horas1NL > 0 AndAlso ._Valor1NL > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef1_N, ._Horas1NL)
                                    End If
                                    If .Coef2_N > 0 AndAlso ._Horas2NL > 0 AndAlso ._Valor2NL > 0 Then
                                        TempValor += DTOVencHoraExtraordinaria.CalculaValor(ValorHoraExtra, .Coef2_N, ._Horas2NL)
                                    End If
                                End With

                                ' The reported extra-hours difference is the recomputed amount
                                ' minus the reference type-5 value. Example: 180.00 recomputed
                                ' against 150.00 stored gives 30.00.
                                ValorHorasExtras = UtilService.Arredonda(TempValor - abonoIncompletude.Valor_Abono, 2)

                                ' The recalculated copy's type-5 allowances are replaced by the
                                ' reference object, so the totals compare this allowance
                                ' unchanged, and the difference is reported only through
                                ' ValorHorasExtras.
                                vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = 5)

                                'Como no mês anterior todos os abonos mantém o associado calculado corretamente
                                ' iremos remover o abono associado e reinserir depois de recalcular as horas extra
                                'Só fazemos isto com mais detalhe nas horas extra
                                vencimentoFunc.Vencimentos_Abonos.Add(abonoIncompletude)

                            End If
                        End If

                        Dim diferencaSubsidioRefeicao As Double = 0
                        ' Meal-allowance correction runs only when requested and the reference has
                        ' meal-allowance data. It uses the type-2 allowance from each side, and
                        ' either may be Nothing.
                        If CorrigirSubRef AndAlso vencimentoFunc_SD.Vencimento_SubRefeicao IsNot Nothing Then
                            Dim abonoSubsidioRefeicao = vencimentoFunc.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = 2)

                            Dim abonoSubsidioRefeicao2 = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = 2)

                            Dim diasUteisAno = vencimentoFunc_SD.Vencimento_SubRefeicao.Dias_Uteis
                            Dim diasUteisFaltas = vencimentoFunc_SD.Vencimento_SubRefeicao.Dias_Faltas
                            Dim diasRetroactivoAnoCorrente = 0
                            If vencimentoFunc_SD.Vencimento_SubRefeicao.TotalR_CorrenteAno > 0 Then
                                diasRetroactivoAnoCorrente = vencimentoFunc_SD.Vencimento_SubRefeicao.DiasR_CorrenteAno
                            End If


                            ' With a fixed increase, all working days count. Otherwise days =
                            ' working days − absence days + current-year retroactive days, and
                            ' retroactive days count only when their total is positive.
                            Dim tempDias As Integer = 0
                            If ValorFixoAumentoSR <> 0 Then
                                tempDias = diasUteisAno
                            Else
                                tempDias = diasUteisAno - diasUteisFaltas + diasRetroactivoAnoCorrente
                            End If

                            If tempDias > 0 AndAlso abonoSubsidioRefeicao IsNot Nothing Then

                                Dim tempValor As Double = 0
                                If ValorFixoAumentoSR <> 0 Then
                                    tempValor = UtilService.Arredonda(tempDias * (ValorFixoAumentoSR), 2)
                                    diferencaSubsidioRefeicao = UtilService.Arredonda(tempValor, 2)
                                Else
                                    ' Example without a fixed increase: 22 days − 2 absences = 20
                                    ' days × 4.77 = 95.40, minus a reference allowance of 90.00
                                    ' gives 5.40. With a fixed increase of 0.50 over 22 days, the
                                    ' difference is 11.00 with no subtraction.
                                    tempValor = UtilService.Arredonda(tempDias * valorSR_Ano, 2)
                                    diferencaSubsidioRefeicao = UtilService.Arredonda(tempValor - If(abonoSubsidioRefeicao2 Is Nothing, 0.0, abonoSubsidioRefeicao2.Valor_Abono), 2)
                                End If
                            End If

                            'Atualizar o abono em vencimentoFunc
                            vencimentoFunc.Vencimentos_Abonos.Remove(abonoSubsidioRefeicao)

                            ' The recalculated meal allowance is replaced by the reference object,
                            ' which may be Nothing. The null sweep just below removes such an
                            ' entry before any sum reads it.
                            vencimentoFunc.Vencimentos_Abonos.Add(abonoSubsidioRefeicao2)

                            ' A reference meal allowance of exactly zero forces the reported meal
                            ' difference to zero, even if a value was computed above.
                            If abonoSubsidioRefeicao2 IsNot Nothing AndAlso abonoSubsidioRefeicao2.Valor_Abono = 0 Then
                                diferencaSubsidioRefeicao = 0
                            End If


                        End If

                        'Remover Abonos sem valor
                        vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x Is Nothing)

                        'Verificar se o abono com percentagem tem correção feita pelo top10 anterior, neste caso a percentagem permanece associado ao abono correto
                        Dim listaAbonosFK_Vencimentos_Descontos_DespDes As New List(Of Integer)
                        ' A positive recalculated allowance whose type is outside the listed set
                        ' and whose FK_Abono does not appear in the reference is collected for
                        ' removal. Only allowances shared with the reference survive.
                        For Each abonoVerificar In vencimentoFunc.Vencimentos_Abonos.Where(Function(x) x.Valor_Abono > 0 AndAlso
                                                                                               Not {2, 5, 9, 11, 13, 19, 20, 21, 22, 36, 37}.Contains(x.Tipo_Abono))
                            Dim FK_Vencimento_Abono = abonoVerificar.FK_Abono
                            If Not vencimentoFunc_SD.Vencimentos_Abonos.Exists(Function(x) x.FK_Abono = FK_Vencimento_Abono) Then
                                listaAbonosFK_Vencimentos_Descontos_DespDes.Add(FK_Vencimento_Abono)
                            End If
                        Next

                        If listaAbonosFK_Vencimentos_Descontos_DespDes.Count > 0 Then
                            vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) listaAbonosFK_Vencimentos_Descontos_DespDes.Contains(x.FK_Abono))
                        End If

                        'Aplicar percentagens as rubricas selecionadas
                        If LTiposAbonosAplicaPercentagem.Count > 0 Then
                            ' For each selected type, the first reference allowance is deep-cloned
                            ' into the recalculated copy and increased. PercentagemAumento is a
                            ' fraction, not a percent: 1000.00 with 0.009 gives 1009.00. The
                            ' result is not rounded here.
                            For Each aux_TipoAbono In LTiposAbonosAplicaPercentagem

                                If vencimentoFunc_SD.Vencimentos_Abonos.Exists(Function(x) x.Tipo_Abono = aux_TipoAbono) Then
                                    Dim AbonoFonte = vencimentoFunc_SD.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = aux_TipoAbono)
                                    'Não altera associação onde existe ND140 ou D90
                                    If ListaND140_D90.Contains(AbonoFonte.Codigo_Abono) Then Continue For

                                    ' Types whose reference allowance is ND140 or D90 are skipped
                                    ' before this point, so the allowance added by the ND140/D90
                                    ' step is left in place.
                                    vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = aux_TipoAbono)

                                    vencimentoFunc.Vencimentos_Abonos.Add(AbonoFonte.DeepClone())

                                    Dim AbonoDestino = vencimentoFunc.Vencimentos_Abonos.FirstOrDefault(Function(x) x.Tipo_Abono = aux_TipoAbono)
                                    If AbonoDestino IsNot Nothing Then
                                        AbonoDestino.Valor_Abono = AbonoFonte.Valor_Abono + (AbonoFonte.Valor_Abono * PercentagemAumento)
                                    End If
                                End If

                            Next
                        End If

                        'Remover Abonos sem valor
                        vencimentoFunc.Vencimentos_Abonos.RemoveAll(Function(x) x.Valor_Abono = 0)

                        ' Recalculated totals are rebuilt from the pruned allowances. Net pay =
                        ' total allowances − Total_Descontos, which includes any copied type-9
                        ' deduction.
                        Dim TotalAbonos_City = UtilService.Arredonda(vencimentoFunc.Vencimentos_Abonos.Sum(Function(x) x.Valor_Abono), 2)
                        Dim TotalaReceber_City = UtilService.Arredonda(TotalAbonos_City - vencimentoFunc.Vencimentos_DadosFunc.Total_Descontos, 2)

                        'Atualizar Total Abonos e Total a receber
                        vencimentoFunc.Vencimentos_DadosFunc.Total_Abonos = TotalAbonos_City
                        vencimentoFunc.Vencimentos_DadosFunc.Total_Receber = TotalaReceber_City

                        Dim DiferencaPorTotalAbonos As Double = 0
                        ' Either compare full allowance totals, or exclude type 2 so that
                        ' meal-allowance changes appear only in diferencaSubsidioRefeicao. Both
                        ' give recalculated minus reference. Example: 1050.00 against 1000.00
                        ' gives 50.00.
                        If VerificaDiferencaPeloTotalAbonos Then
                            'Calcular o total de abonos do vencimento do top10
                            Dim TotalAbonos_Inovar = UtilService.Arredonda(vencimentoFunc_SD.Vencimentos_Abonos.Sum(Function(x) x.Valor_Abono), 2)

                            DiferencaPorTotalAbonos = UtilService.Arredonda(vencimentoFunc.Vencimentos_DadosFunc.Total_Abonos - TotalAbonos_Inovar, 2)

                        Else
                            'Calcular o total de abonos sem os subsídios refeição
                            Dim TotalAbonos_Inovar As Double = vencimentoFunc_SD.Vencimentos_Abonos.Where(Function(x) x.Tipo_Abono <> 2).Sum(Function(x) x.Valor_Abono)

                            Dim TotalAbonos_CitySemSR As Double = vencimentoFunc.Vencimentos_Abonos.Where(Function(x) x.Tipo_Abono <> 2).Sum(Function(x) x.Valor_Abono)

                            ' In this branch the reference sum is not rounded before subtraction.
                            ' Only the difference is rounded to 2 places.
                            DiferencaPorTotalAbonos = UtilService.Arredonda(TotalAbonos_CitySemSR - TotalAbonos_Inovar, 2)
                        End If

                        'Guardar nova linha
                        ListaMeses_Recalculados.Add(New DTORecalculoVencimento_Mes(Mes_, utilVencService.DaNomeMesVencimento(Mes_, False, False),
                                                                               FK_Vencimento, vencimentoFunc_SD.Vencimentos_DadosFunc.Total_Receber,
                                                                               vencimentoFunc.Vencimentos_DadosFunc.Total_Receber, DiferencaPorTotalAbonos, diferencaSubsidioRefeicao, ValorHorasExtras))
                    Next
                Next

                ' An employee with no month line, for example one skipped by the corrected-payslip
                ' check, is left out of the result.
                If ListaMeses_Recalculados.Count > 0 Then
                    ResultadoFinal.Add(New DTORecalculoVencimento(PK_Venc_ParaCalculo, PK_Funcionario, NumProc,
                                                                  Nome_Func, TemDocente, ListaMeses_Recalculados))
                End If

            Next

            ' An empty list is returned when no payslip matches the year, month range and filters.
            Return ResultadoFinal
        End Function

    End Class
End Namespace
