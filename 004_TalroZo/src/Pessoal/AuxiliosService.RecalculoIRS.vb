' Recalculates the January income-tax (IRS, discount type 5) and supplementary tax (IRSS, type
' 555) withholdings for a list of staff, and carries any difference into their stored February
' payslips. It then rebuilds that month's bank file and payment guides. For each February payslip
' row, the January payslip is reloaded through VencimentosService and its stored IRS and IRSS are
' compared with freshly calculated ones. Only when a value differs is the February payslip
' reloaded, adjusted component by component, retotalled and saved. The bank file and FF111 guides
' are regenerated after every payslip has been handled, so they run over the adjusted February
' figures. The month numbers, folha name, multi-currency flag and log flag are set once at the top
' and shared by every employee.
Option Strict Off

Imports System.Data.OleDb
Imports galnevex.MVCProject
Imports MilaLia.Core
Imports SubSonic
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports System.Data.SqlClient

Imports TalroZo.GLOBAL_

Imports MilaLia.Avaliacoes
Imports InovarDal.DALGERAL
Imports InovarDal.SGPSCALPENDA


Imports MilaLia.Reporting
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports Relatorios.Alunos
Imports Relatorios.Common
Imports Comunicacao
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports galnevex.Services
Imports InovarDal.DALFRC

Namespace Pessoal

    Partial Public Class AuxiliosService


#Region " Auxilio de doença - recalculo IRS/IRSS Janeiro para Fevereiro - NAO APLICAVEL AO INICIAL"

        ''' <summary>
        ''' MesJaneiro and MesFevereiro are month numbers used both for lookups and for the
        ''' generated folha name. ListaFKPessoal restricts which staff are visited.
        ''' TipoLogAuxilioCorrido picks the D_Log record whose existence switches between the two
        ''' IRS adjustment formulas. The bank file and guides for MesFevereiro are rebuilt whenever
        ''' ListaFKPessoal has entries, even if no payslip changed.
        ''' </summary>
        Public Function Recalcula_IRS_IRSS_Janeiro2016ParaFevereiro2016(IDEscola As Integer, Ano As Integer, _
                                                          TipoLogAuxilioCorrido As String, _
                                                          MesJaneiro As Integer, MesFevereiro As Integer, _
                           ListaFKPessoal As List(Of Integer), _
                          LogUtilizadorIP As String, NIFEscola As String) As List(Of DTOValidadorDadosFunc)


            Dim oCore As New List(Of DTOValidadorDadosFunc)

            Dim oServ As New TabelasGeraisService
            Dim oVencimentoServ As New VencimentosService
            Dim oUtilVencimentosService As New UtilVencimentosService
            Dim oUtilService As New GLOBAL_.UtilService

            ' With Ano = 2016 this gives "Auxilio Recalculo IRS_IRSS JAN 2016 Para FEV 2016". The
            ' same name is passed to every load, calculation, save, bank-file deletion and log
            ' entry below.
            Dim NomeFolhaAuxilioCorrido As String = "Auxilio Recalculo IRS_IRSS JAN " & Ano & " Para FEV " & Ano & ""

            ' Read once and passed unchanged to every DaVencimentoFuncionario and SaveVencimento
            ' call, so all employees are handled under the same currency mode.
            Dim MultiMoedaActivo As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            ' The query returns only February payslips, so a listed employee with no February row
            ' is never visited. The February columns (funding source, activity, hours) are reused
            ' to reload January.
            Dim sSql As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, Pessoal.Docente "
            sSql &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            sSql &= "WHERE (Ano = @Ano) AND (Mes = @MesFevereiro) "
            sSql &= "AND (FK_Pessoal IN " & GLOBAL_.UtilService.BuildIN(ListaFKPessoal, "") & ") "

            ' Ano and MesFevereiro are bound as parameters, while the staff filter is built inline
            ' from ListaFKPessoal by BuildIN.
            Dim oDt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("Ano", Ano), SQL.Parameter("MesFevereiro", MesFevereiro))

            'log dos utilizadores
            Dim oLog As New D_Log(D_Log.Columns.TipoLOG, TipoLogAuxilioCorrido)
            ' True when the D_Log lookup by TipoLOG finds an existing record (IsNew False). It is
            ' evaluated once before the loop, so every employee in the run goes through the same
            ' IRS branch further down.
            Dim LogIsNEW As Boolean = Not oLog.IsNew


            For Each Row As DataRow In oDt.Rows


                ' The second TryGetValue argument is the fallback, so an unreadable column becomes
                ' 0. A zero funding source is then used as-is in the January PK lookup.
                Dim FkPessoal As Integer = oUtilService.TryGetValue(Of Integer)(Row("FK_Pessoal"), 0)
                Dim FonteFinanciamentoID As Integer = oUtilService.TryGetValue(Of Integer)(Row("FonteFinanciamento"), 0)
                Dim ActividadeID As Integer = oUtilService.TryGetValue(Of Integer)(Row("Actividade"), 0)
                Dim HorarioSemanal As Double = oUtilService.TryGetValue(Of Double)(Row("HorarioSemanal"), 0)

                Dim TotalAbonos As Double = oUtilService.TryGetValue(Of Double)(Row("TotalAbonos"), 0)

                ' PK of the February payslip. It is passed when reloading February, so the
                ' recalculation edits that existing record.
                Dim IDVencimento As Integer = oUtilService.TryGetValue(Of Integer)(Row("PK_Vencimento"), 0)

                Dim EsDocente As String = oUtilService.TryGetValue(Of String)(Row("Docente"), "")

                Dim EsDocenteBool As Boolean = False

                ' Trim lets " S" count as teacher staff. Any other value, including the ""
                ' fallback, gives False. The flag is used only by SaveVencimento.
                If Trim(EsDocente) = "S" Then
                    EsDocenteBool = True
                Else
                    EsDocenteBool = False
                End If


                'aqui vou carregar para EXCEL apenas as Faltas do mes anterior (JANEIRO),uso EXCEL pois na DB NAO estao guardadas as faltas (precisão)

                Dim ID_JaneiroVencimento As Integer = oUtilVencimentosService.DaPKVencimento(IDEscola, FkPessoal, Ano, MesJaneiro, FonteFinanciamentoID)

                ' A zero PK means no January payslip exists for this funding source, so there is
                ' nothing to compare. The employee is skipped and their February payslip is left
                ' untouched.
                If ID_JaneiroVencimento = 0 Then
                    Continue For 'nao sei como chegou aqui, mas nao tem Janeiro enao tem fevereiro receve auxilio, entao passa
                End If

                ' Loads January by its own PK, using February's funding source, activity and
                ' hours. Its Vencimentos_Descontos list is both what is compared against the
                ' recalculation and the "before" side of every difference computed later.
                Dim oCargaV As DTOVencimento = oVencimentoServ.DaVencimentoFuncionario(1, FkPessoal, Ano, MesJaneiro, FonteFinanciamentoID, ActividadeID, HorarioSemanal, True, NomeFolhaAuxilioCorrido, ID_JaneiroVencimento, "", MultiMoedaActivo, -1, False, 0, NIFEscola, False)

                'normalmente nao sao feitos inserts e updates num REGION..END REGION
                'mas neste caso a estrutura é HIPER COMPLEXO praça recalcular NOVAMENTE toda a(s) estrutura(s) para saber qual é o valor certo
                'pois poderao haver alterações no vencimento (carregar faltas, actividades, etc),logo deu trabalho, mas compensa
                'e nao foi feito uma estrutura só para este (JAN-FEV)

#Region "calculo JANEIRO"

                ' Pairs of stored vs recalculated January values. Only the last matching discount
                ' entry's stored value survives in each pair.
                Dim TotalDescontosIRS As Double = 0
                Dim TotalDescontosIRS_Calculado As Double = 0

                Dim TotalValorDesconto_IRSSuplementar As Double = 0
                Dim TotalValorDesconto_IRSSuplementar_Calculado As Double = 0

                ' These flags drive everything after the loop. February is reloaded, adjusted and
                ' saved only if at least one is set.
                Dim Bhouvealteracao_IRS As Boolean = False, Bhouvealteracao_IRSSuplementar As Boolean = False

                ' Hold the recalculated January discounts. They are reused after the loop as the
                ' "after" side of the January difference.
                Dim oDescIRS As DTOVencimentoDesconto = Nothing

                Dim oDescIRSSuplementar As DTOVencimentoDesconto = Nothing


                ' Entries whose value is unchanged just continue. The loop exits early once both
                ' IRS and IRSS have been found changed, because nothing further can alter the
                ' outcome.
                For Each oDesconto As DTOVencimentoDesconto In oCargaV.Vencimentos_Descontos

                    ' Only codes 5 and 555 are examined; every other discount type falls through
                    ' untouched.
                    Select Case oDesconto.Tipo_Desconto

                        Case 5


                            TotalDescontosIRS = oDesconto.Valor_Desconto

                            ' The recalculation runs at most once per employee. A second type-5
                            ' entry would be compared against the same recalculated object.
                            If oDescIRS Is Nothing Then
                                ' Recalculates January IRS from the January payslip's own horario,
                                ' abonos, rubrica principal, SFN and cessation data, with the
                                ' whole loaded payslip as context.
                                oDescIRS = oVencimentoServ.CalculaDesconto_IRS(ID_JaneiroVencimento, _
                                                              1, _
                                                              FkPessoal, Ano, MesJaneiro, _
                                                              oCargaV.Vencimentos_DadosFunc.Vencimento_Horario, oCargaV.Vencimentos_DadosFunc.Vencimento_Horario, _
                                                              oCargaV.Vencimentos_Abonos, _
                                                              oCargaV.Vencimento_RubricaPrincipal, _
                                                              oCargaV.Vencimento_SFN, _
                                                              oCargaV.Vencimento_CessacaoFunc, Nothing, Nothing, 0, oCargaV)
                            End If
                            TotalDescontosIRS_Calculado = oDescIRS.Valor_Desconto

                            ' The comparison is exact. A stored 120.00 against a recalculated
                            ' 120.01 counts as a change and sets the flag.
                            If TotalDescontosIRS = TotalDescontosIRS_Calculado Then
                                'nao houve alteracoes 
                                Continue For
                            Else 'houve alteraçãoe no calculo do IRS
                                Bhouvealteracao_IRS = True
                                'vou neste desconto ver qual foi a percentagem descontada, pois é esta que vai ser usada para o desconto nos valores da t.vec excluindo o 102
                                'pois para o calculo IRS suplementar no MES, diferença FEV vs JAN, é usado os valores das ta.EC, antes de descontar o IRS normal

                                If Bhouvealteracao_IRSSuplementar = True Then
                                    ' Both taxes are now known to have changed, so scanning
                                    ' further entries would add nothing.
                                    Exit For
                                End If

                            End If

                        Case 555


                            TotalValorDesconto_IRSSuplementar = oDesconto.Valor_Desconto

                            If oDescIRSSuplementar Is Nothing Then
                                ' Recalculates January IRSS from the loaded January payslip and
                                ' its discount list, under the same folha name.
                                oDescIRSSuplementar = oVencimentoServ.CalculaDesconto_IRSSuplementar(ID_JaneiroVencimento, _
                                                                                                    1, _
                                                                                                    FkPessoal, Ano, MesJaneiro, _
                                                                                                    oCargaV, oCargaV.Vencimentos_Descontos, _
                                                                                                    NomeFolhaAuxilioCorrido, Nothing, False, False)
                            End If
                            TotalValorDesconto_IRSSuplementar_Calculado = oDescIRSSuplementar.Valor_Desconto

                            ' Same exact comparison as for IRS. Any difference marks the
                            ' supplementary tax for adjustment.
                            If TotalValorDesconto_IRSSuplementar = TotalValorDesconto_IRSSuplementar_Calculado Then
                                'nao houve alteracoes 
                                Continue For
                            Else 'houve alteraçãoe no calculo do IRS
                                Bhouvealteracao_IRSSuplementar = True

                                'preciso ver se houve alteraçao no calculo normal do IRS, pois é tudo relacionado
                                'se houve alteraçao no IRS normal vou ver ao nivel da relacao dos valores com faltas

                                If Bhouvealteracao_IRS = True Then
                                    ' Mirror of the IRS case: stop once both flags are set.
                                    Exit For
                                End If

                            End If

                    End Select


                Next

#End Region

                'agora so sera necessario recalcular/calcular se houver alteraçoes 

                Dim oVencimentoFevereiro As DTOVencimento = Nothing

                ' February is loaded only when something changed. The IRSS branch reuses this
                ' object if it was already loaded here.
                If Bhouvealteracao_IRS = True Then

                    ' Same arguments as the January load, except for the month and IDVencimento.
                    ' The February payslip is therefore rebuilt under identical funding source,
                    ' activity and hours.
                    oVencimentoFevereiro = oVencimentoServ.DaVencimentoFuncionario(1, FkPessoal, Ano, MesFevereiro, FonteFinanciamentoID, ActividadeID, HorarioSemanal, True, NomeFolhaAuxilioCorrido, IDVencimento, "", MultiMoedaActivo, -1, False, 0, NIFEscola, False)

                    'recalculo IRS  (esares do fevereiro antes das alteraçoes da t.vec,abates,etc)
                    Dim oDescIRS_Antes As DTOVencimentoDesconto = oCargaV.Vencimentos_Descontos.FirstOrDefault(Function(x As DTOVencimentoDesconto) x.Tipo_Desconto = Descontos_Tipos_Base.IRS)

                    'Alteração ao desconto do IRS...
                    Dim oDescIRS_Alterado As DTOVencimentoDesconto = oVencimentoFevereiro.Vencimentos_Descontos.FirstOrDefault(Function(x As DTOVencimentoDesconto) x.Tipo_Desconto = Descontos_Tipos_Base.IRS)


                    ' Both branches move February by (recalculated January − stored January) per
                    ' component. Only the second clamps each edited component at zero.
                    If LogIsNEW = True Then
                        'diferença entre irs calculados de Fev e Jan para ser aplicado ao valor guardado do IRS de Fevereiro
                        Dim ValorDescontoAno_Diff = oDescIRS.DTO_DescIRS.Desconto_Ano - oDescIRS_Antes.DTO_DescIRS.Desconto_Ano

                        Dim _DescontoSubFerias_Diff = oDescIRS.DTO_DescIRS._DescontoSubFerias - oDescIRS_Antes.DTO_DescIRS._DescontoSubFerias
                        Dim _DescontoSubNatal_Diff = oDescIRS.DTO_DescIRS._DescontoSubNatal - oDescIRS_Antes.DTO_DescIRS._DescontoSubNatal
                        Dim _DescontoPensoes_Diff = oDescIRS.DTO_DescIRS.Desconto_Pensoes - oDescIRS_Antes.DTO_DescIRS.Desconto_Pensoes
                        Dim _DescontoAnoAnterior_Diff = oDescIRS.DTO_DescIRS.Desconto_AnoAnterior - oDescIRS_Antes.DTO_DescIRS.Desconto_AnoAnterior


                        If Not ValorDescontoAno_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano += ValorDescontoAno_Diff
                        End If

                        If Not _DescontoSubFerias_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias += _DescontoSubFerias_Diff
                        End If

                        If Not _DescontoSubNatal_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal += _DescontoSubNatal_Diff
                        End If

                        If Not _DescontoPensoes_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes += _DescontoPensoes_Diff
                        End If

                        If Not _DescontoAnoAnterior_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior += _DescontoAnoAnterior_Diff
                        End If

                        'try again para ser mais "real"??
                        oDescIRS_Alterado.Valor_Desconto = Math.Floor(oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano + _
                                                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias + _
                                                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal + _
                                                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes + _
                                                            oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior)
                    Else

                        'diferença entre irs calculados de Fev e Jan para ser aplicado ao valor guardado do IRS de Fevereiro
                        Dim ValorDescontoAno_Diff = oDescIRS_Antes.DTO_DescIRS.Desconto_Ano - oDescIRS.DTO_DescIRS.Desconto_Ano

                        Dim _DescontoSubFerias_Diff = oDescIRS_Antes.DTO_DescIRS._DescontoSubFerias - oDescIRS.DTO_DescIRS._DescontoSubFerias
                        Dim _DescontoSubNatal_Diff = oDescIRS_Antes.DTO_DescIRS._DescontoSubNatal - oDescIRS.DTO_DescIRS._DescontoSubNatal
                        Dim _DescontoPensoes_Diff = oDescIRS_Antes.DTO_DescIRS.Desconto_Pensoes - oDescIRS.DTO_DescIRS.Desconto_Pensoes
                        Dim _DescontoAnoAnterior_Diff = oDescIRS_Antes.DTO_DescIRS.Desconto_AnoAnterior - oDescIRS.DTO_DescIRS.Desconto_AnoAnterior


                        If Not ValorDescontoAno_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano -= ValorDescontoAno_Diff
                            '10.12.25 se txIRS for 0 e 101#1 houver penhora (exo valor descontado fique negativo ( ja auateceu)
                            If oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano < 0 Then
                                oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano = 0
                            End If
                        End If

                        If Not _DescontoSubFerias_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias -= _DescontoSubFerias_Diff
                            '10.12.25 se txIRS for 0 e 101#1 houver penhora (exo valor descontado fique negativo ( ja auateceu)
                            If oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias < 0 Then
                                oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias = 0
                            End If
                        End If

                        If Not _DescontoSubNatal_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal -= _DescontoSubNatal_Diff
                            '10.12.25 se txIRS for 0 e 101#1 houver penhora (exo valor descontado fique negativo ( ja auateceu)
                            If oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal < 0 Then
                                oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal = 0
                            End If
                        End If

                        If Not _DescontoPensoes_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes -= _DescontoPensoes_Diff
                            '10.12.25 se txIRS for 0 e 101#1 houver penhora (exo valor descontado fique negativo ( ja auateceu)
                            If oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes < 0 Then
                                oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes = 0
                            End If
                        End If

                        If Not _DescontoAnoAnterior_Diff = 0 Then
                            oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior -= _DescontoAnoAnterior_Diff
                            '10.12.25 se txIRS for 0 e 101#1 houver penhora (exo valor descontado fique negativo ( ja auateceu)
                            If oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior < 0 Then
                                oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior = 0
                            End If
                        End If

                        'try again para ser mais "real"??
                        oDescIRS_Alterado.Valor_Desconto = Math.Floor(oDescIRS_Alterado.DTO_DescIRS.Desconto_Ano + _
                                                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubFerias + _
                                                            oDescIRS_Alterado.DTO_DescIRS._DescontoSubNatal + _
                                                            oDescIRS_Alterado.DTO_DescIRS.Desconto_Pensoes + _
                                                            oDescIRS_Alterado.DTO_DescIRS.Desconto_AnoAnterior)
                    End If


                End If

                If Bhouvealteracao_IRSSuplementar = True Then

                    ' Loads February only if the IRS branch did not already do so. This keeps any
                    ' IRS edits on the same object.
                    If oVencimentoFevereiro Is Nothing Then
                        oVencimentoFevereiro = oVencimentoServ.DaVencimentoFuncionario(1, FkPessoal, Ano, MesFevereiro, FonteFinanciamentoID, ActividadeID, HorarioSemanal, True, NomeFolhaAuxilioCorrido, IDVencimento, "", MultiMoedaActivo, -1, False, 0, NIFEscola, False)
                    End If

                    'recalculo IRS  (esares do fevereiro antes das alteraçoes da t.vec,abates,etc)
                    Dim oDescIRSSuplementar_Antes As DTOVencimentoDesconto = oCargaV.Vencimentos_Descontos.FirstOrDefault(Function(x As DTOVencimentoDesconto) x.Tipo_Desconto = Descontos_Tipos_Especiais.IRSS)

                    Dim oDescIRSSuplementar_Alterado As DTOVencimentoDesconto = oVencimentoFevereiro.Vencimentos_Descontos.FirstOrDefault(Function(x As DTOVencimentoDesconto) x.Tipo_Desconto = Descontos_Tipos_Especiais.IRSS)

                    'diferença entre irs calculados de Fev e Jan para ser aplicado ao valor guardado do IRS de Fevereiro
                    Dim ValorDescontoAno_Diff = oDescIRSSuplementar.DTO_DescIRSSuplementar.Valor_Desconto - oDescIRSSuplementar_Antes.DTO_DescIRSSuplementar.Valor_Desconto

                    Dim _DescontoSubFerias_Diff = oDescIRSSuplementar.DTO_DescIRSSuplementar.ValorDesconto_Ferias - oDescIRSSuplementar_Antes.DTO_DescIRSSuplementar.ValorDesconto_Ferias
                    Dim _ValorDesconto_Natal_Diff = oDescIRSSuplementar.DTO_DescIRSSuplementar.ValorDesconto_Natal - oDescIRSSuplementar_Antes.DTO_DescIRSSuplementar.ValorDesconto_Natal
                    Dim _Descontos_Pensoes_Diff = oDescIRSSuplementar.DTO_DescIRSSuplementar.Descontos_Pensoes - oDescIRSSuplementar_Antes.DTO_DescIRSSuplementar.Descontos_Pensoes
                    Dim _Desconto_Anterior_Diff = oDescIRSSuplementar.DTO_DescIRSSuplementar.Desconto_Anterior - oDescIRSSuplementar_Antes.DTO_DescIRSSuplementar.Desconto_Anterior


                    If Not ValorDescontoAno_Diff = 0 Then
                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Valor_Desconto += ValorDescontoAno_Diff
                    End If

                    If Not _DescontoSubFerias_Diff = 0 Then
                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.ValorDesconto_Ferias += _DescontoSubFerias_Diff
                    End If

                    If Not _ValorDesconto_Natal_Diff = 0 Then

                        ' The Natal component is never pushed below zero. If it would be, the
                        ' whole difference goes to Valor_Desconto instead. Example: Natal 10 with
                        ' a difference of −15 would give −5, so Natal stays 10 and Valor_Desconto
                        ' drops by 15.
                        If oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.ValorDesconto_Natal + _ValorDesconto_Natal_Diff >= 0 Then
                            oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.ValorDesconto_Natal += _ValorDesconto_Natal_Diff
                        Else
                            oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Valor_Desconto += _ValorDesconto_Natal_Diff
                        End If

                    End If

                    If Not _Descontos_Pensoes_Diff = 0 Then
                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Descontos_Pensoes += _Descontos_Pensoes_Diff
                    End If

                    If Not _Desconto_Anterior_Diff = 0 Then
                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Desconto_Anterior += _Desconto_Anterior_Diff
                    End If

                    'try again para ser mais "real"??
                    oDescIRSSuplementar_Alterado.Valor_Desconto = Math.Floor(oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Valor_Desconto + _
                                                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.ValorDesconto_Ferias + _
                                                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.ValorDesconto_Natal + _
                                                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Descontos_Pensoes + _
                                                        oDescIRSSuplementar_Alterado.DTO_DescIRSSuplementar.Desconto_Anterior)

                End If


                ' February totals are recomputed only after both taxes have been adjusted, so they
                ' reflect every edit made above.
                If Bhouvealteracao_IRS = True OrElse Bhouvealteracao_IRSSuplementar = True Then

                    Dim TotalDescontos As Double = 0
                    ' Sums every February discount, not just IRS and IRSS. The stored totals then
                    ' match the full discount list.
                    For Each oDesc As DTOVencimentoDesconto In oVencimentoFevereiro.Vencimentos_Descontos
                        TotalDescontos += oDesc.Valor_Desconto
                    Next

                    ' Example: Total_Abonos 1500 minus discounts 280.456 gives 1219.544, which
                    ' rounds to 1219.54. Total_Descontos is stored as 280.46. Math.Round without
                    ' arguments rounds exact halves to the even digit.
                    Dim TotalReceber As Double = oVencimentoFevereiro.Vencimentos_DadosFunc.Total_Abonos - TotalDescontos

                    TotalReceber = Math.Round(TotalReceber, 2)  '23.09.23

                    oVencimentoFevereiro.Vencimentos_DadosFunc.Total_Descontos = Math.Round(TotalDescontos, 2) '06.07.2023 preciso de arredondar valores senao no registo a diferença é apanhada
                    oVencimentoFevereiro.Vencimentos_DadosFunc.Total_Receber = TotalReceber

                    ' Persists the adjusted February payslip under the recalculation folha name,
                    ' using the teacher flag and multi-currency mode read earlier.
                    oVencimentoServ.SaveVencimento(1, NomeFolhaAuxilioCorrido, EsDocenteBool, True, oVencimentoFevereiro, False, LogUtilizadorIP, MultiMoedaActivo, False, NIFEscola, False, 0)

                    'log
                    oServ.SaveRegistoLOG(Ano, UCase(NomeFolhaAuxilioCorrido), "Recalculou_vencimento_PK:" & oVencimentoFevereiro.Vencimentos_DadosFunc.PK_Vencimento & " ## Nome:" & oVencimentoFevereiro.Vencimentos_DadosFunc.Nome_Pessoal & "", Nothing, LogUtilizadorIP)

                End If




            Next
            'atualizar na ta.vec. e desc.vencimentos


            'tenho de atualizar na ta vec e "desconto vencimentos"
            'calcular vaores totais de tudo

            If ListaFKPessoal.Count > 0 Then

                'apagar Ficheiro Banco para recalcular

                Dim oServBancos As New BancosService

                ' Runs once for all staff after the loop. The February bank file is regenerated so
                ' it reflects the saved payslips.
                Dim IDFichBanco As Integer = oServBancos.DaIDFicheiroBanco(IDEscola, Ano, MesFevereiro)

                Dim ReferenciaEscolaBanco As String = ""
                Dim NIBEscola As String = ""

                Dim DataTransf As DateTime = Nothing

                ' Reference, NIB and transfer date are read before deletion because deleting and
                ' recalculating would otherwise lose them.
                Dim oFichBanco As New FicheiroBanco(IDFichBanco)

                ReferenciaEscolaBanco = oFichBanco.ReferenciaEscolaBanco
                NIBEscola = oFichBanco.NIBEscola
                DataTransf = oFichBanco.DataTransferencia


                'apagar registo na guiaVencimento (301 - 317 - 30.08.2022, antes estava apenas 301 (cativado) e quando existia recalculo da 317 , esta era duplicada) 
                oServBancos.ApagaFicheiroBanco(IDFichBanco, NomeFolhaAuxilioCorrido)

                'recalcular
                oServBancos.CalculaValoresFicheiroBanco(IDEscola, Ano, MesFevereiro, LogUtilizadorIP)
                ' Saved bank details are restored only when a bank file existed beforehand
                ' (non-zero ID). For a first-time file, the recalculated defaults are kept.
                If IDFichBanco <> 0 Then oServBancos.RepoeDadosFicheiroBanco(IDEscola, Ano, MesFevereiro, ReferenciaEscolaBanco, NIBEscola, DataTransf, LogUtilizadorIP)

                Dim oUtilServiceVencimento As New UtilVencimentosFolhas
                Dim ListaDescontosVencimento_DTOGuia As List(Of DTOGuiaDescontoVencimento) = Nothing

                Dim ListaFFdestePagamento As New List(Of Integer)

                ' The five funding sources whose February discount totals are gathered. 111, 123
                ' and 243 are resolved per year through FFService, while 153 and 242 are used
                ' literally.
                ListaFFdestePagamento.Add(FFService.GetFF_111(Ano, "")) 'FEV -> quando é salario normal
                ListaFFdestePagamento.Add(FFService.GetFF_123(Ano, 0, "")) 'FEV -> quando é salario normal
                ListaFFdestePagamento.Add(153) 'FEV -> quando é salario normal
                ListaFFdestePagamento.Add(242) 'FEV -> quando é salario normal
                ListaFFdestePagamento.Add(FFService.GetFF_243(Ano, "")) 'FEV -> quando é salario normal

                ' Totals per discount type across those funding sources for February. These are
                ' the source values copied into the guides below.
                ListaDescontosVencimento_DTOGuia = oUtilServiceVencimento.DaValoresDescontosFolhaVencimentos(IDEscola, Ano, MesFevereiro, ListaFFdestePagamento, 0, "", True, False, True)

                'tenho de fazer isto apenas para a FF111 e 401 apenas pois os outros o valor nao sofreu alteraçao
                Dim ListaDescontosVencimento_GV As List(Of DTOGuiaDescontoVencimento) = oUtilServiceVencimento.DaGuiasDescontosVencimentos(IDEscola, Ano, MesFevereiro, FFService.GetFF_111(Ano, ""), False)

                For Each Row As DTOGuiaDescontoVencimento In ListaDescontosVencimento_GV

                    Dim CodFuncao As Integer = Row.Tipo_Desconto

                    ' Only IRSS guides (code 555) are updated; every other discount type is passed
                    ' over.
                    Select Case CodFuncao

                        Case 555

                            ' A Data_Pagamento of five or more characters skips the guide. Only
                            ' guides with a shorter or empty payment date are rewritten.
                            If Row.Data_Pagamento.Length >= 5 Then
                                Continue For
                            Else
                                ' Matches the freshly computed totals by discount type; the first
                                ' match is used.
                                Dim oDTO As DTOGuiaDescontoVencimento = ListaDescontosVencimento_DTOGuia.Find(Function(x As DTOGuiaDescontoVencimento) x.Tipo_Desconto = Row.Tipo_Desconto)

                                If Not oDTO Is Nothing Then

                                    Dim oGuiaVencimento As New GuiasVencimento(Row.PK_GuiaDescontoVencimento)

                                    ' Only existing guide records are updated. No guide is created
                                    ' when the PK does not load one.
                                    If oGuiaVencimento.IsNew = False Then

                                        ' Every amount is rounded to two decimals before saving.
                                        ' FF243 counts toward the gathered totals but has no
                                        ' separate field written here.
                                        oGuiaVencimento.Valor = Math.Round(oDTO.Valor_Guia, 2) 'ja tinha

                                        oGuiaVencimento.FF111Valor = Math.Round(oDTO._FF111Valor, 2) '01.07.2020 - caso 111
                                        oGuiaVencimento.FF111Valor_D = Math.Round(oDTO._FF111ValorD, 2)
                                        oGuiaVencimento.FF111Valor_Nd = Math.Round(oDTO._FF111ValorND, 2)

                                        oGuiaVencimento.FF123Valor = Math.Round(oDTO._FF123Valor, 2)
                                        oGuiaVencimento.FF123Valor_D = Math.Round(oDTO._FF123ValorD, 2)
                                        oGuiaVencimento.FF123Valor_Nd = Math.Round(oDTO._FF123ValorND, 2)

                                        oGuiaVencimento.FF153Valor = Math.Round(oDTO._FF153Valor, 2)
                                        oGuiaVencimento.FF153Valor_D = Math.Round(oDTO._FF153ValorD, 2)
                                        oGuiaVencimento.FF153Valor_Nd = Math.Round(oDTO._FF153ValorND, 2)

                                        oGuiaVencimento.FF242Valor = Math.Round(oDTO._FF242Valor, 2)
                                        oGuiaVencimento.FF242Valor_D = Math.Round(oDTO._FF242ValorD, 2)
                                        oGuiaVencimento.FF242Valor_Nd = Math.Round(oDTO._FF242ValorND, 2)

                                        ' Saves the guide with the caller's IP for auditing. This
                                        ' happens per guide, so earlier guides stay saved if a
                                        ' later one fails.
                                        oGuiaVencimento.Save(LogUtilizadorIP)

                                    End If

                                End If
                            End If

                    End Select

                Next

            End If

            Return oCore

        End Function

#End Region


    End Class

End Namespace
