' Runs the monthly payroll validation for one school, year and month by calling a long, fixed
' sequence of check methods. Some checks are on this class and others are on
' ValidadorVencNewService, ValidadorPessoalService and AuxiliosService. Each result is wrapped in
' a DTOValidadorVencimentos holding an error type, a Portuguese caption, a flag that is True when
' the check returned rows, and the rows themselves. The checks share only the input parameters and
' one setting read from DALPESSOAL.Config, which is passed to two of them. Several blocks run only
' for particular years or months, and the duplicate-salary step deletes records and re-checks
' before the checks listed after it run.
Imports InovarDal
Imports Newtonsoft.Json
Imports SubSonic
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOsRECORRENTE
Imports TalroZo.DALDTOsREPORTING
Imports RestSharp
Imports ServiceStack.Text

Namespace Pessoal
    Partial Public Class ValidadorVencService

        ''' <summary>
        ''' Builds and returns the full list of validation entries for IDEscola in Ano/Mes.
        ''' AnoLetTexto is used only by the end-of-school-year dependents check and its caption.
        ''' Angola and NIFEscola are only forwarded to the few checks that take them. There is no
        ''' exception handling, so a failure in any check aborts the whole run and returns nothing.
        ''' Deletions already made by the duplicate step stay in place when that happens.
        ''' </summary>
        Public Function RunValidadorVencimentos(IDEscola As Integer, Ano As Integer, Mes As Integer, AnoLetTexto As String, Angola As Boolean, NIFEscola As String) As List(Of DTOValidadorVencimentos)
            ' Entries are appended in call order, so callers receive them in exactly the sequence
            ' of this method. Most checks add an entry even when they find nothing, with the flag
            ' False.
            Dim Validacoes = New List(Of DTOValidadorVencimentos)

            ' Reads the setting that controls how SS day counts are handled for incomplete
            ' schedules. It is forwarded to the SS-file comparison and the negative-allowances
            ' payroll check further down.
            Dim _conf = New InovarDal.DALPESSOAL.Config(1)
            ' Defaults to True so that an unset configuration value still gives the two dependent
            ' checks a definite value. A stored value overrides it only when HasValue reports one.
            Dim TrataNumDiasSSHorIncompletos As Boolean = True
            If _conf.TrataNumDiasSSHorIncompletosHasValue Then
                TrataNumDiasSSHorIncompletos = _conf.TrataNumDiasSSHorIncompletos
            End If

            ' The block runs only for November 2013 and adds three entries that appear in no other
            ' month.
            If Ano = 2013 And Mes = 11 Then
                Dim YA = Check_VencimentosApagadosNovembro2013SFN()
                ' The flag comes from the row count, so this entry reports only when the query
                ' found rectified salaries.
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosApagadosNovembro2013SFN, "Vencimentos Retificados Pela Atualização 2013.005 r1563", YA.Count > 0, YA, Nothing))

                Dim YI = Check_VencimentosRecalcIRSNovembro2013SFN()
                ' Same pattern as the entry above: the flag is True only when the IRS
                ' recalculation query returned rows.
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosRecalcIRSNovembro2013SFN, "Vencimentos Recalculado IRS Pela Atualização 2013.005 r1564", YI.Count > 0, YI, Nothing))

                Dim l_RecalcIRS As New List(Of DTOValidadorDadosFunc)
                ' This row has zero ids, an empty name and the flag argument True, so the entry
                ' carries one row with no employee data.
                l_RecalcIRS.Add(New DTOValidadorDadosFunc(0, 0, 0, "", True, 0, 0, 0, ""))
                ' The flag is passed as the literal True, so in November 2013 this entry always
                ' reports, whatever the data holds.
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosRecalcIRSNovembro2013, "Recalcular IRS Novembro 2013", True, l_RecalcIRS, Nothing))
            End If

            ' The personnel service returns DTOValidadorPessoalDadosFunc, which is a different
            ' shape from the salary DTO. The rows are therefore copied into DTOValidadorDadosFunc
            ' below before being attached.
            Dim l_FilhosFimAnoLet As List(Of DTOValidadorPessoalDadosFunc) = New ValidadorPessoalService().Check_Filhos24AnosFinalAno(IDEscola, AnoLetTexto, Ano, Mes)
            ' Unlike most checks, this entry is added only when rows exist. For months with no
            ' such dependents the result list has no entry of this type at all, rather than an
            ' entry with the flag False.
            If l_FilhosFimAnoLet.Count > 0 Then
                Dim l_FilhosFimAnoLet_Aux As List(Of DTOValidadorDadosFunc) = New List(Of DTOValidadorDadosFunc)
                For Each item In l_FilhosFimAnoLet
                    ' Fields the personnel DTO does not supply are filled with 0.
                    ' Outras_Observacoes is carried over into the last slot.
                    l_FilhosFimAnoLet_Aux.Add(New DTOValidadorDadosFunc(0, item.PK_Pessoal, item.Numero_Processo, item.Nome_Funcionario, item.Pessoal_Docente, 0, 0, 0, item.Outras_Observacoes))
                Next
                ' The caption embeds AnoLetTexto, so an empty text yields a caption ending in
                ' empty parentheses.
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FilhosCom24AnosFinalAnoLetivo, "Descendentes c/ 24 anos Final Ano Letivo (" & AnoLetTexto & ")", True, l_FilhosFimAnoLet_Aux, Nothing))
            End If

            ' The two unprocessed-salary checks only read and report; neither removes anything.
            Dim VencimentosNaoProcessados = Check_VencimentosNaoProcessados(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosNaoProcessados, "Vencimentos Não Processados", VencimentosNaoProcessados.Count > 0, VencimentosNaoProcessados, Nothing))

            Dim VencimentosApagadosNaoProcessados = Check_VencimentosApagadosENaoProcessados(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosApagadosENaoProcessados, "Vencimentos Apagados e Não Reprocessados", VencimentosApagadosNaoProcessados.Count > 0, VencimentosApagadosNaoProcessados, Nothing))

            ' This first query finds the duplicates that the block below will try to remove.
            Dim VencimentosDuplicados = Check_VencimentosDuplicados(IDEscola, Ano, Mes)
            'Apaga os que tiverem duplicados
            Dim ZAux As New AuxiliosService
            ' With no duplicates found, no deletion is attempted and the original empty result is
            ' reported.
            If VencimentosDuplicados.Count > 0 Then
                ' Tracks employees already handled. One employee can appear in several duplicate
                ' rows, and the delete works per employee, not per row.
                Dim l_FuncProcessados As List(Of Integer) = New List(Of Integer)

                For Each funcdup In VencimentosDuplicados
                    ' The Contains test limits deletion to one call per employee. For example,
                    ' rows for PK_Pessoal 5, 5 and 7 give two calls, for 5 and 7.
                    If Not l_FuncProcessados.Contains(funcdup.PK_Pessoal) Then
                        ZAux.DeleteVencimentosDuplicados(IDEscola, funcdup.PK_Pessoal, Ano, Mes)
                    End If
                    ' The Add runs even for employees already in the list, so the list may hold
                    ' repeats. Contains still gives the right answer for the next row.
                    l_FuncProcessados.Add(funcdup.PK_Pessoal)
                Next
                ' Re-running the query after deletion means the reported entry lists only
                ' duplicates that survived the delete, not the ones just removed.
                VencimentosDuplicados = Check_VencimentosDuplicados(IDEscola, Ano, Mes)
            End If
            ' The entry is added whether or not deletion happened. If every duplicate was removed,
            ' the flag is False and the list is empty.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosDuplicados, "Vencimentos Duplicados", VencimentosDuplicados.Count > 0, VencimentosDuplicados, Nothing))

            ' Each ValidadorVencNewService check creates its own new instance, so no state is
            ' carried between those calls in this method.
            Dim VencimentosDupliMesmoNIF = New ValidadorVencNewService().Check_VencimentosDuplicados_MesmoNIF(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosDupliMesmoNIF, "Vencimentos duplicados (mesmo NIF)", (VencimentosDupliMesmoNIF.Count > 0), VencimentosDupliMesmoNIF, Nothing))

            ' The caption explains the rule as changes after day 8 of the month or after the funds
            ' request was created. The date logic itself lives in the check.
            Dim VencimentosAlteradosAposDia8 = Check_VencimentosAlteradosAposDia8(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosAlteradosAposDia8, "Vencimentos Alterados Após Dia 8 do Mês (ou criação da requisição de fundos)", VencimentosAlteradosAposDia8.Count > 0, VencimentosAlteradosAposDia8, Nothing))

            Dim DescontoTipoADSEPercErrada = Check_DescontoTipoADSEPercErrada(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoTipoADSEComPercErrada, "Verificar Desconto SADPSP/ADM/SADGNR/SADSMJ", DescontoTipoADSEPercErrada.Count > 0, DescontoTipoADSEPercErrada, Nothing))

            ' This and the next two checks cover parental-leave absences from different angles:
            ' missing allowance, missing monthly values, and the F140/F141 codes.
            Dim VencimentosFaltasParentalidadeSemAbono = Check_VencimentosComFaltasParentalidadeSemAbono(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentoComFaltasParentalidadeSemAbono, "Vencimentos C/ Faltas Parentalidade Sem Abono", VencimentosFaltasParentalidadeSemAbono.Count > 0, VencimentosFaltasParentalidadeSemAbono, Nothing))

            Dim VencimentosFaltasParentalidadeSemValorMeses = Check_FaltasParentalidadeSemVencimentosMeses(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FaltasParentalidadeSemVencimentosMeses, "Vencimentos C/ Faltas Parentalidade Sem Valor nos Meses", (VencimentosFaltasParentalidadeSemValorMeses.Count > 0), VencimentosFaltasParentalidadeSemValorMeses, Nothing))

            Dim VencimentosFaltasParentalidadeF140 = New ValidadorVencNewService().Check_VencimentosParentalidade_F140_141(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FaltasParentalidadeF140, "Vencimentos C/ Faltas Parentalidade (F140 e F141)", VencimentosFaltasParentalidadeF140.Count > 0, VencimentosFaltasParentalidadeF140, Nothing))

            Dim VencimentosSemAtividade = Check_VencimentosSemAtividade(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosSemAtividade, "Vencimentos Sem Atividade", VencimentosSemAtividade.Count > 0, VencimentosSemAtividade, Nothing))

            ' The index and base-salary comparisons that follow are separate checks, so a salary
            ' can appear in more than one of these entries.
            Dim DiferencasIndices = Check_DiferencasIndices(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasIndices, "Vencimentos Com Indices Diferentes", DiferencasIndices.Count > 0, DiferencasIndices, Nothing))

            Dim DiferencasVencBase = New ValidadorVencNewService().Check_DiferencasVencimentoBase(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasVencimentoBase, "Vencimentos Com Vencimento Base Diferentes", DiferencasVencBase.Count > 0, DiferencasVencBase, Nothing))

            Dim VencimentosComVencBaseDifIndice = New ValidadorVencNewService().Check_VencimentosComVencBaseDiferenteIndice(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosComVencBaseDifIndice, "Vencimentos Com Vencimento Base Diferente do Indice", VencimentosComVencBaseDifIndice.Count > 0, VencimentosComVencBaseDifIndice, Nothing))

            Dim VencimentosComSFN = New ValidadorVencNewService().Check_VencimentosComSFN(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosComSFN, "Vencimentos Com SFN", VencimentosComSFN.Count > 0, VencimentosComSFN, Nothing))

            ' The next three checks compare stored totals against their parts: net amount, the sum
            ' of allowances and the sum of deductions.
            Dim DiferencasAbonosDescontos = Check_DiferencasAbonosDescontosReceber(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasTotalReceber, "Diferenças Total a Receber", DiferencasAbonosDescontos.Count > 0, DiferencasAbonosDescontos, Nothing))

            Dim DiferencasAbonos_TotalAbonos = Check_DiferencasAbonos_TotalAbonos(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasAbonoTotalAbonos, "Diferenças Soma dos Abonos", DiferencasAbonos_TotalAbonos.Count > 0, DiferencasAbonos_TotalAbonos, Nothing))

            Dim DiferencasDescontos_TotalDescontos = Check_DiferencasDescontos_TotalDescontos(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasDescontoTotalDescontos, "Diferenças Soma dos Descontos", DiferencasDescontos_TotalDescontos.Count > 0, DiferencasDescontos_TotalDescontos, Nothing))

            ' The caption says zero abonos, descontos or receber count, but which of these the
            ' check actually tests is decided inside the check.
            Dim VencimentosZero = Check_VencimentosZero(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosZero, "Vencimentos Zero (Abonos/Descontos/Receber)", VencimentosZero.Count > 0, VencimentosZero, Nothing))

            Dim AbonosNegativos = Check_AbonosNegativos(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.AbonosNegativos, "Abonos Negativos", AbonosNegativos.Count > 0, AbonosNegativos, Nothing))

            Dim DescontosNegativos = Check_DescontosNegativos(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosNegativos, "Descontos Negativos", DescontosNegativos.Count > 0, DescontosNegativos, Nothing))

            ' The error type name and the caption describe this check differently. The entry is
            ' built from whatever rows the check returns.
            Dim DiferencaFaltasRubrica = Check_VencimentosValorProcessarDiferenteValorAbono(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentoComFaltasValorProcessarDuplicado, "Diferenças Faltas / Rubrica Principal", (DiferencaFaltasRubrica.Count > 0), DiferencaFaltasRubrica, Nothing))

            'Diferenças de -0,01 ou +0,01 a deixar passar em vencimentos e nas folhas de vencimentos com rubricas negativas
            Dim DiferencasVencimentoNegativos = Check_DiferencasVencimentoNegativo(IDEscola, Ano, Mes)
            ' The comment above notes the ±0.01 tolerance. That tolerance is applied inside
            ' Check_DiferencasVencimentoNegativo, not here.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentoNegativo, "Vencimentos com Totais Negativos", DiferencasVencimentoNegativos.Count > 0, DiferencasVencimentoNegativos, Nothing))

            'Para testar os Descontos CGA
            Dim CGASemEntidadePatronal = Check_DescontosCGASemEntidadePatronal(IDEscola, Ano, Mes)
            ' The block of CGA checks begins here. Each check is independent and reports its own
            ' entry, so one deduction can be flagged several times.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoCGASemEntidadePatronal, "Descontos P/ CGA sem Entidade Patronal", CGASemEntidadePatronal.Count > 0, CGASemEntidadePatronal, Nothing))

            Dim CGAEntPatronalErrada = Check_DescontosCGAComEntidadePatronalErrada(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosCGAComValorEntidadeErrada, "Descontos P/ CGA com valor Ent. Patronal errado", CGAEntPatronalErrada.Count > 0, CGAEntPatronalErrada, Nothing))

            Dim DescCGACodigo61ComQuota = Check_DescontosCGACodigo61ComQuotas(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CodigosCGA61ComQuota, "Código CGA 61 com Valor Quota", DescCGACodigo61ComQuota.Count > 0, DescCGACodigo61ComQuota, Nothing))

            Dim DescontosCGAComMaisDe30Dias = Check_DescontosCGAComMaisDe30Dias(IDEscola, Ano, Mes)
            ' The caption limits this rule to CGA codes 01 and 61 with more than 30 days in total.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosGCAComMaisDe30Dias, "Códigos CGA 01 e 61 com Total Dias > 30", DescontosCGAComMaisDe30Dias.Count > 0, DescontosCGAComMaisDe30Dias, Nothing))

            Dim DescCGACodigo61RemunErrada = Check_DescontosCGACodigo61RemunErrada(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CodigosCGA61ComRemuneracaoErrada, "Código CGA 61 com Remuneração Errada", DescCGACodigo61RemunErrada.Count > 0, DescCGACodigo61RemunErrada, Nothing))

            Dim DescCGACodigoMovimento9Positivo = Check_DescontosCGACodigoMovimento9Positivo(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CGAMovimento9Positivo, "CGA com Código Movimento 9 e Valores Positivos", DescCGACodigoMovimento9Positivo.Count > 0, DescCGACodigoMovimento9Positivo, Nothing))

            Dim CGAComHorarioCompleto = Check_DescontosCGAComHorarioCompleto(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CodigosCGAComHorarioCompleto, "Códigos CGA com valor no Horário Completo (verificar ficheiro CGA)", CGAComHorarioCompleto.Count > 0, CGAComHorarioCompleto, Nothing))

            Dim CGASemNumeroDeDias = Check_DescontosCGASemNumeroDias(IDEscola, Ano, Mes)
            ' The caption string ends with a trailing space, which is shown as is to the user.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CodigosCGASemNumeroDias, "Códigos CGA sem Número de Dias ", CGASemNumeroDeDias.Count > 0, CGASemNumeroDeDias, Nothing))

            Dim CGASemEntidadePatronalSS = Check_DescontosCGASemEntidadePatronalSS(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoCGASemEntidadePatronalSS, "Descontos P/ CGA sem Entidade Patronal P/ SS", (CGASemEntidadePatronalSS.Count > 0), CGASemEntidadePatronalSS, Nothing))

            Dim CGASemReducaoSalarial = Check_DescontosCGASemReducaoSalarial(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CGASemReducaoSalarial, "Código 01 Sem Redução Salarial", CGASemReducaoSalarial.Count > 0, CGASemReducaoSalarial, Nothing))

            Dim DescCGALinhasIdenticas = Check_DescontosCGALinhasIdenticas(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CGAComLinhasIdenticas, "Descontos CGA com o mesmo Código/Data Efeito", (DescCGALinhasIdenticas.Count > 0), DescCGALinhasIdenticas, Nothing))

            'Retroativos
            Dim DescCGAComRetroNegativos = New ValidadorVencNewService().Check_DescontosCGAComRetroDoencaNegativos(Ano, Mes)
            ' This check receives only Ano and Mes and no IDEscola, so any filtering by school is
            ' up to the check itself.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.CGARetroDoencaNegativos, "Descontos CGA com valores negativos", (DescCGAComRetroNegativos.Count > 0), DescCGAComRetroNegativos, Nothing))

            Dim DescContosCGAeSS = Check_DescontosCGAeSS(IDEscola, Ano, Mes)
            ' Reports salaries that carry both CGA and SS deductions in the same month.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosComSSeCGA, "Descontos CGA e SS Simultaneo", (DescContosCGAeSS.Count > 0), DescContosCGAeSS, Nothing))

            Dim DiferencasADSE = Check_DiferencasADSE(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasADSE, "Diferenças nos Descontos da ADSE", (DiferencasADSE.Count > 0), DiferencasADSE, Nothing))


            'Validação da remuneração da ADSE
            Dim DiferencasRemunADSE = Check_DiferencasRemunDescontoADSE(IDEscola, Ano, Mes)
            ' Reports ADSE deductions that have no matching remuneration, which is distinct from
            ' the amount differences reported just above.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoSemRemuneracaoADSE, "Descontos para ADSE sem Remuneração", (DiferencasRemunADSE.Count > 0), DiferencasRemunADSE, Nothing))

            ' The check comparing ADSE remuneration with base salary runs only from 2022 onwards.
            ' Earlier years get no entry of this type.
            If Ano >= 2022 Then
                Dim DiferencasADSE_RemunInferiorVencBase = (New ValidadorVencNewService).Check_RemunADSEDiferenteVencimentoBase(IDEscola, Ano, Mes)
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoADSERemuneracaoMenorVencBase, "Descontos para ADSE com Remuneração inferior ao Venc. Base", (DiferencasADSE_RemunInferiorVencBase.Count > 0), DiferencasADSE_RemunInferiorVencBase, Nothing))
            End If

            Dim VencFichADSEEmFalta = Check_FaltaVencimentoFicheiroADSE(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FaltaVencimentosFicheiroADSE, "Vencimentos em Falta no Ficheiro ADSE", (VencFichADSEEmFalta.Count > 0), VencFichADSEEmFalta, Nothing))

            Dim DescEntPatronalADSENegativa = Check_EntidadePatronalADSENegativa(IDEscola, Ano, Mes)
            ' This check and the next one both target the employer share of ADSE. Only the second
            ' receives Angola and NIFEscola.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.EntidadePatronalADSENegativa, "Entidade Patronal ADSE negativa", (DescEntPatronalADSENegativa.Count > 0), DescEntPatronalADSENegativa, Nothing))

            Dim EntidadePatronalADSEErrada = Check_EntidadePatronalADSEErrada(IDEscola, Ano, Mes, Angola, NIFEscola)
            ' Angola and NIFEscola are forwarded so the employer-share check can vary by school.
            ' How they are used is decided inside the check.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.EntidadePatronalADSEErrada, "Verificar Desconto Entidade Patronal ADSE", (EntidadePatronalADSEErrada.Count > 0), EntidadePatronalADSEErrada, Nothing))

            ' Same conversion pattern as the dependents check: personnel rows are copied into the
            ' salary DTO with zero-filled fields.
            Dim NIssRepetidos As List(Of DTOValidadorPessoalDadosFunc) = New ValidadorPessoalService().Check_NISSRepetidos(IDEscola, Ano, Mes)
            Dim NIssRepetidosList As List(Of DTOValidadorDadosFunc) = New List(Of DTOValidadorDadosFunc)
            For Each item In NIssRepetidos
                ' The observations slot is set to an empty string here, unlike the dependents
                ' conversion, which copies Outras_Observacoes.
                NIssRepetidosList.Add(New DTOValidadorDadosFunc(0, item.PK_Pessoal, item.Numero_Processo, item.Nome_Funcionario, item.Pessoal_Docente, 0, 0, 0, ""))
            Next
            ' Unlike the dependents entry, this one is always added, with the flag False when no
            ' repeated SS numbers exist.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.PessoalComNISSRepetidos, "Números SS repetidos", (NIssRepetidosList.Count > 0), NIssRepetidosList, Nothing))

            'Ficheiro da SS
            Dim VencFichSSalrns As List(Of DTOValidadorDadosFunc) = Check_FaltaVencimentoFicheiroSS(IDEscola, Ano, Mes)
            ' The next three checks compare salaries with the SS and CGA files. The third compares
            ' the CGA file against the previous month's employee count.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FaltaVencimentosFicheiroSS, "Vencimentos em Falta no Ficheiro SS", (VencFichSSalrns.Count > 0), VencFichSSalrns, Nothing))

            Dim VencFichCGAalrns As List(Of DTOValidadorDadosFunc) = Check_FaltaVencimentoFicheiroCGA(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FaltaVencimentosFicheiroCGA, "Vencimentos em Falta no Ficheiro CGA", (VencFichCGAalrns.Count > 0), VencFichCGAalrns, Nothing))

            Dim VencFichCGAmenosFuncMesAnterior = New ValidadorVencNewService().Check_FicheiroCGAMenosFuncionariosQueMesAnterior(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FicheiroCGAMenosRegistosQueMesAnterior, "Registos em falta no Ficheiro CGA (em relação ao mês anterior)", (VencFichCGAmenosFuncMesAnterior.Count > 0), VencFichCGAmenosFuncMesAnterior, Nothing))

            'Validação para ver se o tributável corresponde ao desconto para o IRS
            Dim DiferencasTributavelIRS = Check_DiferencasTributavelDescontoIRS(IDEscola, Ano, Mes)
            ' Flags IRS deductions that have no taxable total behind them, as the comment above
            ' describes.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontoSemTributavelIRS, "Descontos para IRS sem Total Tributável", (DiferencasTributavelIRS.Count > 0), DiferencasTributavelIRS, Nothing))

            Dim DiferencasSs = Check_DiferencasSS(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasSS, "Diferenças nos Descontos da Seg. Social", (DiferencasSs.Count > 0), DiferencasSs, Nothing))

            'Valida se os funcionários do filtro têm registos da Seg.Social Duplicados 
            Dim RegsSSDup = Check_RegistosSSDuplicados(IDEscola, Ano, Mes)
            ' Reports employees in the filter who have duplicated SS records.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSDuplicados, "Descontos para Seg. Social Duplicados", (RegsSSDup.Count > 0), RegsSSDup, Nothing))

            'Valida se os funcionários do filtro têm a remuneração para a Seg.Social mas o desconto está a zero
            Dim RegsSSRemSDesc = Check_RegistosSSComRemuneracaoSemDesconto(IDEscola, Ano, Mes)
            ' Reports SS records that have a remuneration value but a zero deduction.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSComRemunSemDesconto, "Registos para Seg. Social C/ Remuneração S/ Desconto", (RegsSSRemSDesc.Count > 0), RegsSSRemSDesc, Nothing))

            'Verificar se são registos com valores negativos e caso seja, se estão mal configurados
            Dim RegsSSComValoresNegativos = Check_RegistosSSNegativos(IDEscola, Ano, Mes)
            ' Reports SS records with negative values. The check decides whether they are
            ' misconfigured.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSComValoresNegativos, "Registos para Seg. Social C/ Valores Negativos", (RegsSSComValoresNegativos.Count > 0), RegsSSComValoresNegativos, Nothing))

            'Verificar se são registos com valores negativos e caso seja, se estão mal configurados
            Dim RegsSSComValoresNegativosSuperiores = New ValidadorVencNewService().Check_DescontoAnulacaoSS(IDEscola, Ano, Mes)
            ' Uses the same comment as the check above, but this one calls the SS cancellation
            ' check. Its caption is about negative values larger than the reference month.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSValoresNegativosSupMesAnterior, "Seg. Social C/ Valores Negativos (superiores ao mês de referência)", (RegsSSComValoresNegativosSuperiores.Count > 0), RegsSSComValoresNegativosSuperiores, Nothing))


            Dim SSSemTipoB = New ValidadorVencNewService().Check_DescontosSSSemCodigo_B(IDEscola, Ano, Mes)
            ' Reports SS deduction records that lack type 'B'.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSSemTipoB, "Registos para Seg. Social sem tipo 'B'", (SSSemTipoB.Count > 0), SSSemTipoB, Nothing))

            'NOVO
            Dim SSMuitasCasasDec = New ValidadorVencNewService().Check_Descontos_SS_CasasDecimais(Ano, Mes)
            ' This check, like the retroactive CGA one, takes only Ano and Mes, with no school id.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RegistosSSMuitasCasasDecimais, "Descontos para Seg. Social com muitas casas decimais", (SSMuitasCasasDec.Count > 0), SSMuitasCasasDec, Nothing))

            Dim l_VencSemCGA_SS = New ValidadorVencNewService().Check_VencimentosSemCGAouSS(IDEscola, Ano, Mes)
            ' Reports salaries that have neither a CGA nor an SS deduction.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosSemSSouCGA, "Vencimentos sem desconto para a CGA ou SS", (l_VencSemCGA_SS.Count > 0), l_VencSemCGA_SS, Nothing))

            Dim l_VencCGA_HorIncompleto = New ValidadorVencNewService().Check_VencimentosCGASemHorarioCompleto(IDEscola, Ano, Mes)
            ' Reports salaries with a CGA deduction where the employee does not have a complete
            ' schedule.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosComCGAeHorarioIncompleto, "Vencimentos com desconto para a CGA sem horário completo", (l_VencCGA_HorIncompleto.Count > 0), l_VencCGA_HorIncompleto, Nothing))

            Dim DiferencasCGA = Check_DiferencasCGA(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasCGA, "Diferenças nos Descontos da CGA", (DiferencasCGA.Count > 0), DiferencasCGA, Nothing))


            Dim l_ContratadoCGAeParental = New ValidadorVencNewService().Check_VencimentosContratados_CGA_Parentalidade(IDEscola, Ano, Mes)
            ' Reports contracted staff who have both CGA and parental-leave records.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.ContratadoCGAParentalidade, "Contratados C/ CGA e Parentalidade", (l_ContratadoCGAeParental.Count > 0), l_ContratadoCGAeParental, Nothing))


            'ERRO 268261
            If Ano = 2025 AndAlso Mes = 2 Then
                ' Runs only for February 2025. The entry's error type and caption refer to index
                ' changes in January, while the list is named after the CGA monthly limit.
                Dim ListErroCGALimiteMensal As List(Of DTOValidadorDadosFunc) = New ValidadorVencNewService().Check_DescontosCGA_Fev_2025(IDEscola, Ano, Mes)
                'Erro 273761
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencMudancaIndiceJaneiro2025, "Vencimentos com mudança de indice em Janeiro", (ListErroCGALimiteMensal.Count > 0), ListErroCGALimiteMensal, Nothing))
            End If


            Dim DiferencasIRS = Check_DiferencasIRS(IDEscola, Ano, Mes)
            ' The IRS and IRSS difference checks both use the DiferencasIRS error type. Only the
            ' caption tells their entries apart.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasIRS, "Diferenças nos Descontos do IRS", (DiferencasIRS.Count > 0), DiferencasIRS, Nothing))

            Dim DiferencasIRSS = Check_DiferencasIRSS(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasIRS, "Diferenças nos Descontos do IRSS", (DiferencasIRSS.Count > 0), DiferencasIRSS, Nothing))

            Dim DiferencasIRSPensoes = Check_DiferencasIRSPensoes(IDEscola, Ano, Mes)
            ' Compares IRS and IRSS deductions across the year's taxable amount and the pensions
            ' taxable amount, as the caption states.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasIRSPensoes, "Descontos IRS e IRSS (Tributavel Ano / Tributável Pensões)", (DiferencasIRSPensoes.Count > 0), DiferencasIRSPensoes, Nothing))

            Dim DiferencasTotalIRS_TotalFicheiro = Check_DiferencasTotalIRS_TotalFicheiroIRS(IDEscola, Ano, Mes)
            ' This entry and the IRSS file comparison below share the
            ' DiferencaIRSTotalVencTotalFicheiro type, so any consumer keying on type sees two
            ' entries.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencaIRSTotalVencTotalFicheiro, "Diferenças Retenção IRS (Vencimento/Ficheiro)", (DiferencasTotalIRS_TotalFicheiro.Count > 0), DiferencasTotalIRS_TotalFicheiro, Nothing))

            'Etapa 3 Validação do IRS
            Dim l_RetroativosRP_IRSSuperiorAoRetroativo As List(Of DTOValidadorDadosFunc) = New ValidadorVencNewService().Check_RetroativosRP_IRSSuperiorAoRetroativo(IDEscola, Ano, Mes)
            ' Reports retroactive payments whose IRS is larger than the retroactive amount itself.
            ' The exclamation marks in the caption make it stand out in the list.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RetroativoIRSComDiferencaMaior, "! ! ! Retroativos de vencimento com IRS superior ao próprio ! ! !", (l_RetroativosRP_IRSSuperiorAoRetroativo.Count > 0), l_RetroativosRP_IRSSuperiorAoRetroativo, Nothing))
            'Etapa 3 Validação do IRS

            Dim DiferencasTotalIRSS_TotalFicheiro As List(Of DTOValidadorDadosFunc) = Check_DiferencasTotalIRSS_TotalFicheiroIRSS(IDEscola, Ano, Mes)
            ' Compares the IRSS retention on salaries with the IRSS file totals.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencaIRSTotalVencTotalFicheiro, "Diferenças Retenção IRSS (Vencimento/Ficheiro)", (DiferencasTotalIRSS_TotalFicheiro.Count > 0), DiferencasTotalIRSS_TotalFicheiro, Nothing))

            Dim TaxasZeroSS = Check_TaxasZeroSS(IDEscola, Ano, Mes)
            ' Reports salaries with a zero SS employer rate.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentoComTaxaZeroSS, "Vencimentos com Taxa Zero na SS (Ent. Patr.)", (TaxasZeroSS.Count > 0), TaxasZeroSS, Nothing))

            Dim diasAbonosFalhas = Check_DiasAbonosFalhas(IDEscola, Ano, Mes)
            ' Reports cases where the days of the allowance for cash handling exceed the working
            ' days of the month.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiasAbonosFalhasMaiorDiasUteis, "Total Dias Abono P/ Falhas superior aos dias utéis", (diasAbonosFalhas.Count > 0), diasAbonosFalhas, Nothing))

            Dim FaltaValoresParcialSFN = Check_FaltaValoresParciaisSFN(IDEscola, Ano, Mes)
            ' Reports SFN records that have totals but no partial values.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.SFNComTotaiseSemParcias, "SFN com valores Totais sem Parciais", (FaltaValoresParcialSFN.Count > 0), FaltaValoresParcialSFN, Nothing))

            Dim VencPessoalInativo = Check_VencimentosPessoalInativo(IDEscola, Ano, Mes)
            ' Reports main-rubric salaries processed after the employee's termination date.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentoPessoalInativo, "Vencimentos processados (rubrica principal) após data cessação", (VencPessoalInativo.Count > 0), VencPessoalInativo, Nothing))

            Dim DiferencasFolhasFicheiroSS = Check_DiferencasFolhasVencFicheiroSS(IDEscola, Ano, Mes, TrataNumDiasSSHorIncompletos)
            ' Receives the configuration flag read at the start. Changing its default therefore
            ' changes what this comparison reports.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencaFolhasFicheiroSS, "Diferenças Entre Folhas Venc. e Ficheiro SS", (DiferencasFolhasFicheiroSS.Count > 0), DiferencasFolhasFicheiroSS, Nothing))

            Dim l_FolhasSS_AnosAnteriores = New ValidadorVencNewService().Check_FolhasVencSS_AA_Negativos(IDEscola, Ano, Mes, NIFEscola)
            ' Here the rows go in the fifth constructor argument and the fourth is Nothing, unlike
            ' every other entry. Consumers must read this type from that other slot.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.FolhaSSAnosAnterioresNegativos, "Entidade Patronal SS (anos anteriores) com valores negativos", (l_FolhasSS_AnosAnteriores.Count > 0), Nothing, l_FolhasSS_AnosAnteriores))

            Dim DiferencasFolhasTotalParcial = Check_DiferencasFolhasVencTotalParciais(IDEscola, Ano, Mes)
            ' Compares the total and partial values within the payroll sheets.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencaFolhasTotalParcial, "Diferenças Nas Folhas Vencimentos Total/Parcial", (DiferencasFolhasTotalParcial.Count > 0), DiferencasFolhasTotalParcial, Nothing))

            Dim DiferencasSuplementosMA = Check_DiferencasSuplementosMesAnteriorEsteMes(IDEscola, Ano, Mes)
            ' The remaining month-over-month checks compare this month with the previous one. They
            ' cover supplements, deductions that disappeared, deductions that appeared, and
            ' changed deduction values.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.SuplementosDifMesAnteriorMesAtual, "Diferenças Suplementos e/ou Gratificações Mês Anterior/Atual", (DiferencasSuplementosMA.Count > 0), DiferencasSuplementosMA, Nothing))

            Dim DiferencasDescontosMATemEsteMes = Check_DiferencasDescontosMesAnteriorNaoTemEsteMes(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosNoMesAnteriorSemMesAtual, "Descontos Mês Anterior Sem Desconto Mês Atual", (DiferencasDescontosMATemEsteMes.Count > 0), DiferencasDescontosMATemEsteMes, Nothing))

            Dim DiferencasDescontosMANao = Check_DiferencasDescontosMesAtualNaoTemMesAnterior(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosNoMesAtualSemMesAnterior, "Descontos Mês Atual Sem Desconto Mês Anterior", (DiferencasDescontosMANao.Count > 0), DiferencasDescontosMANao, Nothing))

            Dim DiferencasDescontosValoresMtemMA = Check_DescontosValoresDiferentesMesAnteriorAtual(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DescontosValoresDiferentesMesAnteriorAtual, "Valores de Descontos Diferentes entre Mês Anterior e Atual", (DiferencasDescontosValoresMtemMA.Count > 0), DiferencasDescontosValoresMtemMA, Nothing))

            ' Written as Not Ano < 2019, this is the same as Ano >= 2019. The two penalty checks
            ' below are both skipped for earlier years.
            If Not Ano < 2019 Then
                Dim list_vencSeparados2ff = New ValidadorVencNewService().Check_Vencimentos2FFComPenhoras(IDEscola, Ano, Mes)
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.Vencimentos2FFComPenhoras, "Vencimentos desdobrados com Penhoras", (list_vencSeparados2ff.Count > 0), list_vencSeparados2ff, Nothing))
            End If

            If Not Ano < 2019 Then
                ' Also receives Angola and NIFEscola, like the ADSE employer-share check.
                Dim list_VencimentosComPenhorasSemDescMin = New ValidadorVencNewService().Check_VencimentosComPenhorasSemMaximoPenhorado(IDEscola, Ano, Mes, Angola, NIFEscola)
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencimentosComMaisPenhorasSemDescObrigatorio, "Vencimentos com Penhoras sem descontar o máximo obrigatório", (list_VencimentosComPenhorasSemDescMin.Count > 0), list_VencimentosComPenhorasSemDescMin, Nothing))
            End If

            Dim DiferencasBancos = Check_DiferencasBancos(IDEscola, Ano, Mes)
            ' The bank checks compare the bank file and then validate the SWIFT codes in it.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasBanco, "Diferenças no Ficheiro para o Banco", (DiferencasBancos.Count > 0), DiferencasBancos, Nothing))

            Dim l_CheckFichBcoSwift = New ValidadorVencNewService().Check_FicheiroBancoSwiftInvalido(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.SWIFTBancoInvalido, "Ficheiro para o Banco (verificar SWIFT's)", (l_CheckFichBcoSwift.Count > 0), l_CheckFichBcoSwift, Nothing))

            Dim list_DifsFichIRS = Check_DiferencasFicheiroIRS(IDEscola, Ano, Mes)
            ' The two IRS file checks compare the file's totals and then its taxable amounts
            ' against the salaries.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasFicheiroIRS, "Diferenças no Ficheiro para o IRS", (list_DifsFichIRS.Count > 0), list_DifsFichIRS, Nothing))

            Dim list_DifsFichIRSajuste = Check_DiferencasTributavelIRSVencimentoFicheiro(IDEscola, Ano, Mes)
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasTributavelFicheiroIRS, "Diferenças Tributável Vencimentos / Ficheiro IRS", (list_DifsFichIRSajuste.Count > 0), list_DifsFichIRSajuste, Nothing))

            Dim list_AbonosNegativosFolhasVenc = Check_AbonosNegativosFolhasVenc(IDEscola, Ano, Mes, TrataNumDiasSSHorIncompletos, NIFEscola)
            ' The check returns an object, not a list. The flag comes from its FolhaVenc_Descricao
            ' count, and both row slots are Nothing, so the entry carries only the flag.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RubricasFolhaVencNegativas, "Folhas Vencimentos com Abonos Negativos", (list_AbonosNegativosFolhasVenc.FolhaVenc_Descricao.Count > 0), Nothing, Nothing))

            Dim list_AbonosNegativosReqFundos = Check_AbonosNegativosReqFundos(IDEscola, Ano, Mes)
            ' As with the entry above, no rows are attached. Only the True/False outcome reaches
            ' the caller.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.RubricasReqFundosNegativas, "Requisição de Fundos com Abonos Negativos", (list_AbonosNegativosReqFundos.Count > 0), Nothing, Nothing))

            Dim list_ReqFundosOutrasPensoesSemFunc = New ValidadorVencNewService().Check_OutrasPensoesSemListaDeFuncionarios(IDEscola, Ano, Mes, NIFEscola)
            ' Reports funds requests where other pensions have no list of employees.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.ReqFundosOutrasPensoesSemFunc, "Requisição de Fundos - Outras Pensões sem funcionários", (list_ReqFundosOutrasPensoesSemFunc.Count > 0), list_ReqFundosOutrasPensoesSemFunc, Nothing))

            Dim list_DifsGuiasTotalSomaFF = Check_DiferencasGuiasTotalSomaFF(IDEscola, Ano, Mes)
            ' Compares each payment slip's value with the total of the funding sources.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.DiferencasGuiasTotalSomaFF, "Diferença Valor Guia / Valor Total Fontes Financiamento", (list_DifsGuiasTotalSomaFF.Count > 0), list_DifsGuiasTotalSomaFF, Nothing))

            'Validação do valor da Parentalidade - Valor Mes de Aumento do Abono para família de parentalidade
            If Ano = 2016 AndAlso Mes = 12 Then
                ' Runs only for December 2016, the month the parental allowance increase applies
                ' to according to the comment above.
                Dim l_ValorParentalidade As List(Of DTOValidadorDadosFunc) = Check_VerificaValorParentalidade(IDEscola, Ano, Mes, Angola, NIFEscola)
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VerificarValorParentalidade, "Confirmar Valor da Parentalidade", (l_ValorParentalidade.Count > 0), l_ValorParentalidade, Nothing))
            End If

            'Validação do valor de 30 dias de doença com Rubrica Principal
            Dim l_30DiasDoencaComRP = Check_30DiasDoencaComRP(IDEscola, Ano, Mes)
            ' Reports salaries that carry both 30 days of sickness and a value in the main rubric.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.ValorDoenca30DiasEValorRubPrincipal, "Valor em Doença e Valor na Rubrica Principal ", (l_30DiasDoencaComRP.Count > 0), l_30DiasDoencaComRP, Nothing))

            'Validação de vencimentos com data de faltas superiores a um mes
            Dim l_VencComFaltas = New ValidadorVencNewService().Check_FaltasEmVencimentoAntes2Meses(IDEscola, Ano, Mes)
            ' The check's name speaks of two months and the caption of one. The period actually
            ' tested is set inside the check.
            Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.VencFaltasDoencaMais2Meses, "Vencimentos com datas de faltas superiores a 1 mes", (l_VencComFaltas.Count > 0), l_VencComFaltas, Nothing))

            'Novo tipo: TipoErroValidacao.AuxHorasExtrasIGEFE2018
            'Para listar os funcionário que receberam o Auxilio de horas extras IGEFE entre Janeiro e Agosto de 2018
            'Aux. Horas Extras IGEFE (Janeiro - Agosto 2018)
            If Ano = 2025 AndAlso Mes = 12 Then
                Dim listIGEFE As List(Of DTOValidadorDadosFunc) = New ValidadorVencNewService().Check_Descontos_CGA_SS_AuxHorasExtrasJanAgo_2018(Ano, 312)
                Validacoes.Add(New DTOValidadorVencimentos(TipoErroValidacao.AuxHorasExtrasIGEFE2018, "Aux. Horas Extras IGEFE (Janeiro - Agosto 2018)", (listIGEFE.Count > 0), listIGEFE, Nothing))
            End If

            ' The list returns every entry added above, in order, including those whose flag is
            ' False.
            Return Validacoes
        End Function

    End Class
End Namespace
