' Recalculates, for each staff member with retroactive pay in a given month, how much IRS was
' charged against how much the figures now give, then writes corrected fixed retroactive values
' back into the month's payslips. GetDiferencaIRS_DL10B reads the month's payslips whose
' retroactive rows carry a nonzero IRSDiferenca. It reloads each person's payslips for that month
' and every earlier month of the year, and returns one DTORecalculoVencimento per person with a
' row per month. UpdateVencimentos_RecalculoValorFixo takes a list of that same DTO type and turns
' each month's _ValorDiferenca into a signed fixed value. It recomputes the payslip's totals,
' saves and logs it, and finally runs CreateCodigosCGA00 for the payslips it collected. Both
' methods report progress through an optional ProgressReporter.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Web
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.Web.HttpContext
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports i9.relatorios.consulta
Imports relatorios.common
Imports i9.Services
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports Ionic.Zip
Imports i9.Services.Security
Imports RestSharp
Imports Newtonsoft.Json
Imports SisoDb.Sql2005
Imports Telerik.Windows.Documents.Spreadsheet.Expressions.Functions
Imports System.Text.RegularExpressions
Imports MilaLia.Core.Extensions
Imports MilaLia.Core
Imports MilaLia.Reporting
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports Abono

Namespace Pessoal
    Partial Public Class AuxiliosServiceNew
        ''' <summary>
        ''' Returns one entry per person, each with a row for every earlier month (1 to
        ''' MesReferencia - 1) and a row for the reference month. A row gives the IRS discount
        ''' actually charged, the value recomputed here, and charged minus recomputed. People whose
        ''' reference payslip cannot be loaded are left out. So are all people when MesReferencia is
        ''' 1, because there are then no earlier months. PBar may be Nothing.
        ''' </summary>
        Public Function GetDiferencaIRS_DL10B(IDEscola As Integer, Ano As Integer, MesReferencia As Integer, PBar As MilaLia.Core.Shared.ProgressReporter) As List(Of DALDTOsPESSOAL.DTORecalculoVencimento)
            Dim ListaVencimentos As New List(Of DALDTOsPESSOAL.DTORecalculoVencimento)
            Dim VencimentSRV As New VencimentosService
            Dim UtilVencService As New UtilVencimentosService
            Dim _multiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            'obter lista de pessoal ee docente
            Dim querystring As String = "SELECT PK_Vencimento, FK_Pessoal, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
            querystring += "FROM Vencimentos INNER JOIN "
            querystring += "VencimentosBase ON VencimentosBase.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
            querystring += "VencimentosBaseRetroactivos ON VencimentosBase.PK_VencimentoBase = VencimentosBaseRetroactivos.FK_VencimentoBase INNER JOIN "
            querystring += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            querystring += "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @MesReferencia) AND (VencimentosBaseRetroactivos.IRSDiferenca <> 0) "
            querystring += "GROUP BY PK_Vencimento, FK_Pessoal, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
            querystring += "ORDER BY Pessoal.Nome "
            ' The GROUP BY collapses the join, which yields one row per retroactive line, into one
            ' row per payslip, funding source and activity. A person can therefore still appear on
            ' several rows.
            Dim tblVenc As DataTable = SQL.Q(
                SubsonicProviderHelpers.Pessoal,
                querystring,
                SQL.Parameter("Ano", Ano),
                SQL.Parameter("MesReferencia", MesReferencia)
                )
            ' Distinct is needed because a person with several payslips in the month appears on
            ' several rows. Later only the first of that person's rows is read.
            Dim Lpessoal As List(Of Integer) = tblVenc.ColumnAsList("FK_Pessoal").Distinct.ToList
            'set progress report
            Dim nComplete = Lpessoal.Count
            If PBar IsNot Nothing Then
                ' The range is 1 to n+1 and the counter starts at 1 and grows after each report.
                ' With 3 people the reports are 1, 2 and 3 of 3.
                PBar.SetMinMax(1, nComplete + 1)
            End If
            Dim actProgresso As Integer = 1

            'obter lista vencimentos
            querystring = "SELECT PK_Vencimento, FK_Pessoal, Mes "
            querystring += "FROM Vencimentos "
            querystring += "WHERE (Ano = @Ano) AND (Mes < @MesReferencia) "
            querystring += "GROUP BY PK_Vencimento, FK_Pessoal, Mes "
            ' Every payslip of the year before the reference month is read in one query. Each
            ' person and month is then looked up in memory instead of querying per month.
            Dim tblAllVenc As DataTable = SQL.Q(
                SubsonicProviderHelpers.Pessoal,
                querystring,
                SQL.Parameter("Ano", Ano),
                SQL.Parameter("MesReferencia", MesReferencia)
                )
            For Each IdPessoal As Integer In Lpessoal
                'Informar utiliador
                'Obter DTO_Vencimentos_Detalhes
                Dim ListVencimentos_mes As New List(Of DALDTOsPESSOAL.DTORecalculoVencimento_Mes)
                ' This can never be empty, since IdPessoal came from this same table. Only row 0
                ' supplies the name, process number and reference payslip, so any other payslip
                ' the person has in the month is ignored.
                Dim dRows_Pessoal As DataRow() = tblVenc.Select("FK_Pessoal = " & IdPessoal & "")
                Dim _docente As String = dRows_Pessoal(0).Try("Docente", "")
                Dim NomePessoal As String = dRows_Pessoal(0).Try("Nome", "")
                Dim NUMPRO As Integer = dRows_Pessoal(0).Try("NumProc", 0)
                Dim FKVencimento As Integer = dRows_Pessoal(0).Try("PK_Vencimento", 0)

                'update
                If PBar IsNot Nothing Then
                    PBar.ReportProgress(actProgresso, "" & NUMPRO & " - " & NomePessoal & " (" & actProgresso & " de " & nComplete & ")")
                End If

                actProgresso += 1

                ' Loads the reference month payslip by its key. If it is missing or has PK 0, the
                ' person is skipped and gets no entry at all.
                Dim _Vencimento As DTOVencimento = VencimentSRV.DaVencimentoFuncionario(IDEscola, IdPessoal, Ano, MesReferencia, 0, 0, 0, True, "", FKVencimento, "", _multiMoeda, 0, False, 0, "", False)
                If _Vencimento Is Nothing OrElse _Vencimento.Vencimentos_DadosFunc.PK_Vencimento = 0 Then
                    Continue For
                End If

                'obter retroactivos pagos
                Dim _TosybeNiaactivos As Double = 0
                ' _TosybeNiaactivos sums, over the earlier months, the retroactive base that the
                ' reference payslip assigns to each month. It is later subtracted from the
                ' reference month's annual taxable value.
                Dim _TotalDiferencaIRS As Double = 0

                ' For each earlier month, a row is always added. When that month has no payslip,
                ' the row's charged, recomputed and difference values are all 0.
                For i As Integer = 1 To MesReferencia - 1
                    Dim _PKVencimentoMesn As Integer = 0

                    'obter Vencimento
                    Dim dRows_Venc As DataRow() = tblAllVenc.Select("FK_Pessoal = " & IdPessoal & " AND Mes = " & i & "")
                    ' If the person has more than one payslip in month i, only the first found is
                    ' used.
                    If (Not dRows_Venc Is Nothing) AndAlso dRows_Venc.Count > 0 Then
                        _PKVencimentoMesn = dRows_Venc(0).Try("PK_Vencimento", 0)
                    End If

                    'recolher ano do vencimento
                    Dim _retroactivos_mes As Double = 0
                    Dim _retroactivos_IRS_diferenca As Double = 0

                    If _PKVencimentoMesn <> 0 Then

                        Dim _Vencimento_i As DTOVencimento = VencimentSRV.DaVencimentoFuncionario(1, IdPessoal, Ano, i, 0, 0, 0, True, "", _PKVencimentoMesn, "", _multiMoeda, 0, False, 0, "", False)
                        If _Vencimento_i IsNot Nothing Then
                        ' _retroactivos_mes is the amount of the Tipo_Desconto 5 discount that was
                        ' actually charged on month i's payslip, or 0 if there is none.
                        Dim _desconto_IRS_mes As DTOVencimentoDesconto = (From x As DTOVencimentoDesconto In _Vencimento_i.Vencimentos_Descontos Where x.Tipo_Desconto = 5).FirstOrDefault
                        If _desconto_IRS_mes IsNot Nothing Then
                            _retroactivos_mes = _desconto_IRS_mes.Valor_Desconto
                        End If

                        'obter retroactivos do mes actual
                        Dim _retroactivos_basereduzido As Double = 0
                        Dim _retroactivos_IRSdescontar As Double = 0
                        Dim _retroactivos_IRSpago As Double = 0

                        ' The reference payslip's retroactive table, entry for month i, gives the
                        ' base now being assigned to that month. Without it, the base stays 0 and
                        ' nothing is added to the running sums.
                        If _Vencimento.Vencimento_RubricaPrincipal IsNot Nothing Then
                            If _Vencimento.Vencimento_RubricaPrincipal.Tabela_Retroactivos IsNot Nothing Then
                                Dim _Retroactivo As DTOVencBaseRetroactivo = _Vencimento.Vencimento_RubricaPrincipal.Tabela_Retroactivos.FirstOrDefault(Function(x) x.Mes = i)
                                If _Retroactivo IsNot Nothing Then
                                    _retroactivos_basereduzido = _Retroactivo.Total_RetroactivoMes
                                    _TosybeNiaactivos += _retroactivos_basereduzido
                                    _TotalDiferencaIRS += _Retroactivo.IRS_Diferenca

                                    'Obter retroactivo pago
                                    If _Vencimento_i.Vencimento_RubricaPrincipal IsNot Nothing Then
                                        If _Vencimento_i.Vencimento_RubricaPrincipal.Tabela_Retroactivos IsNot Nothing Then
                                            Dim _RetroactivoPago As DTOVencBaseRetroactivo = _Vencimento_i.Vencimento_RubricaPrincipal.Tabela_Retroactivos.FirstOrDefault(Function(x) x.Mes = i)
                                            If _RetroactivoPago IsNot Nothing Then
                                                _retroactivos_IRSdescontar = _RetroactivoPago.IRS_Diferenca
                                                _retroactivos_IRSpago = _RetroactivoPago.Total_RetroactivoMes
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If

                        'recolher retroactivos
                        Dim _desconto_IRS As DTOVencimentoDesconto = (From x As DTOVencimentoDesconto In _Vencimento_i.Vencimentos_Descontos Where x.Tipo_Desconto = 5).FirstOrDefault
                        If _desconto_IRS IsNot Nothing Then
                            'obter tributacao anual (com retroactivos do mes em que esta a ser calculado)
                            'recalcular IRS
                            Dim _TributavelAnual As Double = _desconto_IRS.DTO_DescIRS.Tributavel_Ano - _retroactivos_IRSpago + _retroactivos_basereduzido

                            'verificar isencao IRS
                            Dim fExisteRetroativo As Boolean = _Vencimento_i.Vencimentos_Abonos.Exists(Function(x) {"ND140", "D90"}.Contains(x.Codigo_Abono) AndAlso x.Valor_Abono > 0)
                            ' The rate lookup is flagged when month i has any of the two listed
                            ' abono codes with a positive value.
                            Dim _TaxaIRS As Double = UtilVencService.DaTaxaIRSFuncionario(IdPessoal, fExisteRetroativo, Ano, Arredonda(_TributavelAnual, 2))
                            ' The taxable and previous-year values are each multiplied by the
                            ' rate, then the already-deducted difference is added and the sum is
                            ' floored. Example: 10100 × 0.1 + 0 + 5 = 1015.
                            Dim _IRSMensal As Double = Math.Floor(Arredonda(_TributavelAnual, 2) * _TaxaIRS + (Arredonda(_desconto_IRS.DTO_DescIRS.Tributavel_AnoAnterior, 2) * _TaxaIRS) + _retroactivos_IRSdescontar)
                            ' The other deduction components stored on the discount are added,
                            ' giving the full recomputed discount for month i.
                            Dim _TotalDescontosIRS As Double = _IRSMensal + _desconto_IRS.DTO_DescIRS.Desconto_Pensoes + _desconto_IRS.DTO_DescIRS._DescontoRescisao + _desconto_IRS.DTO_DescIRS._DescontoSubFerias + _desconto_IRS.DTO_DescIRS._DescontoSubNatal + _desconto_IRS.DTO_DescIRS._DescontoTrabSuplementar + _desconto_IRS.DTO_DescIRS._DescontoTrabSuplementarAA
                            _retroactivos_IRS_diferenca = _TotalDescontosIRS

                        End If
                        End If
                    End If

                    'adicionar ao mes
                    Dim _diferenca_IRS As Double = Arredonda(_retroactivos_mes - _retroactivos_IRS_diferenca, 2)
                    ' Each row carries the reference month's payslip key (FKVencimento), not month
                    ' i's key, followed by charged, recomputed, difference and two zeros.
                    ListVencimentos_mes.Add(
                        New DALDTOsPESSOAL.DTORecalculoVencimento_Mes(
                        i, UtilVencService.DaNomeMesVencimento(i, False, False), FKVencimento, _retroactivos_mes, _retroactivos_IRS_diferenca, _diferenca_IRS, 0, 0))
                Next i

                'adicionar mes actual
                If ListVencimentos_mes.Count > 0 Then

                    Dim _diferenca_irs_Final As Double = 0
                    Dim _irspago_final As Double = 0
                    Dim _irs_final_base As Double = 0

                    'obter desconto
                    Dim _desconto_IRS As DTOVencimentoDesconto = (From x As DTOVencimentoDesconto In _Vencimento.Vencimentos_Descontos Where x.Tipo_Desconto = 5).FirstOrDefault
                    If _desconto_IRS IsNot Nothing Then
                        'obter tributacao anual (com retroactivos do mes em que esta a ser calculado)
                        'recalcular IRS
                        Dim _TributavelAnual As Double = _desconto_IRS.DTO_DescIRS.Tributavel_Ano - _TosybeNiaactivos

                        'verificar isencao IRS
                        Dim fExisteRetroativo As Boolean = _Vencimento.Vencimentos_Abonos.Exists(Function(x) {"ND140", "D90"}.Contains(x.Codigo_Abono) AndAlso x.Valor_Abono > 0)
                        Dim _TaxaIRS As Double = UtilVencService.DaTaxaIRSFuncionario(IdPessoal, fExisteRetroativo, Ano, Arredonda(_TributavelAnual, 2))
                        Dim _IRSMensal As Double = Math.Floor(Arredonda(_TributavelAnual, 2) * _TaxaIRS + (Arredonda(_desconto_IRS.DTO_DescIRS.Tributavel_AnoAnterior, 2) * _TaxaIRS))
                        Dim _TotalDescontosIRS As Double = _IRSMensal + _desconto_IRS.DTO_DescIRS.Desconto_Pensoes + _desconto_IRS.DTO_DescIRS._DescontoRescisao + _desconto_IRS.DTO_DescIRS._DescontoSubFerias + _desconto_IRS.DTO_DescIRS._DescontoSubNatal + _desconto_IRS.DTO_DescIRS._DescontoTrabSuplementar + _desconto_IRS.DTO_DescIRS._DescontoTrabSuplementarAA
                        _irs_final_base = _TotalDescontosIRS

                        ' If the reference payslip has no Tipo_Desconto 5 discount, its row is not
                        ' added, but the person's entry is still added with the earlier-month
                        ' rows.
                        _diferenca_irs_Final = Arredonda(_desconto_IRS.Valor_Desconto - _TotalDescontosIRS, 2)
                        _irspago_final = _desconto_IRS.Valor_Desconto

                        ListVencimentos_mes.Add(
                        New DALDTOsPESSOAL.DTORecalculoVencimento_Mes(
                        MesReferencia, UtilVencService.DaNomeMesVencimento(MesReferencia, False, False), FKVencimento,
                        _irspago_final, _irs_final_base, _diferenca_irs_Final, 0, 0))
                    End If

                    ListaVencimentos.Add(New DALDTOsPESSOAL.DTORecalculoVencimento(
                    0, IdPessoal, NUMPRO, NomePessoal, _docente, ListVencimentos_mes))
                End If
            Next IdPessoal
            Return ListaVencimentos
        End Function


        ''' <summary>
        ''' For each entry, reloads the payslip to correct in year Ano and month Mes. It writes each
        ''' listed month's _ValorDiferenca into that month's retroactive line as a fixed value,
        ''' updates the retroactive and principal totals, and lets ActualizaDescontos_DL10B2020
        ''' adjust the discounts. It then recomputes totals, saves and logs the payslip. Payslips
        ''' carrying a Tipo_Desconto 4 discount are collected and passed to CreateCodigosCGA00 after
        ''' the loop.
        ''' </summary>
        Public Sub UpdateVencimentos_RecalculoValorFixo(LVenc As List(Of DALDTOsPESSOAL.DTORecalculoVencimento), Ano As Integer, Mes As Integer, UtilizadorLOG As String, TipoLog As String, PBar As MilaLia.Core.Shared.ProgressReporter, NIFEscola As String)
            Dim VencimentSRV As New VencimentosService
            Dim UtilVencService As New UtilVencimentosService
            Dim _GlobalService As New TabelasGeraisService
            Dim _multiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            'toma-se por base o processarMapa da original para calcular o mapa
            'actualizar vencimentos alterados ao longo dos meses
            Dim LVencimentosFuncionario As New List(Of DTOVencimentosDadosFunc)

            'set progress report
            Dim nComplete = LVenc.Count
            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, nComplete + 1)
            End If
            Dim actProgresso As Integer = 1

            'obter lista de vencimentos
            Dim querystring As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade "
            querystring += "FROM Vencimentos  "
            querystring += "WHERE (Ano = @Ano) AND (Mes = @Mes) "
            ' This table supplies the funding source, activity and weekly hours passed to
            ' DaVencimentoFuncionario. It also confirms that the payslip to correct belongs to Ano
            ' and Mes.
            Dim tblVenc As DataTable = SQL.Q(
                SubsonicProviderHelpers.Pessoal,
                querystring,
                SQL.Parameter("Ano", Ano),
                SQL.Parameter("Mes", Mes)
                )

            'apresentar vencimentos
            For Each _Venc In LVenc

                'update
                If PBar IsNot Nothing Then
                    PBar.ReportProgress(actProgresso, "" & _Venc._Processo & " - " & _Venc._Nome & " (" & actProgresso & " de " & nComplete & ")")
                End If

                actProgresso += 1

                'recolher rubrica principal
                If _Venc._FKVencimentoParaCorrigir = 0 Then
                    ' Progress has already been advanced, so skipped entries still count toward
                    ' the bar.
                    Continue For
                End If

                'obter linha de vencimento base
                Dim _dRowsVencimento As DataRow() = tblVenc.Select("PK_Vencimento = " & _Venc._FKVencimentoParaCorrigir & "")
                If _dRowsVencimento Is Nothing OrElse _dRowsVencimento.Count = 0 Then
                    Continue For
                End If

                'obter rubricas usadas
                Dim _TBRubricasUsadas As List(Of DTOPessoalDescontos) = (New PessoalService).GetListaPessoalDescontos_NaoNormais(_Venc._FKPessoal)

                'obter Vencimento
                Dim _FinanciamentoO As Integer = _dRowsVencimento(0).Try("FonteFinanciamento", 0)
                Dim _ActividadeO As Integer = _dRowsVencimento(0).Try("Actividade", 0)
                Dim _horasSemanais As Double = _dRowsVencimento(0).Try("HorarioSemanal", 0.0)
                ' Only the exact value "S", after trimming, marks the person as teaching staff.
                ' The flag affects both the discount update and the save.
                Dim fDocente As Boolean = Trim(_Venc._Docente) = "S"

                'obter vencimento atualizado
                Dim _Vencimento As DTOVencimento = VencimentSRV.DaVencimentoFuncionario(1, _Venc._FKPessoal, Ano, Mes,
                                                                                        _FinanciamentoO, _ActividadeO, _horasSemanais, True, "", _Venc._FKVencimentoParaCorrigir, "", _multiMoeda, -1, False, 0, NIFEscola, False)
                ' Guards against DaVencimentoFuncionario returning some other payslip than the one
                ' requested; that case is skipped.
                If _Vencimento Is Nothing OrElse _Vencimento.Vencimentos_DadosFunc.PK_Vencimento <> _Venc._FKVencimentoParaCorrigir Then
                    Continue For
                End If

                'atualizar meses anteriores
                For Each _mes In _Venc._ListaMeses
                    'obter vencimento anterior
                    Dim _itemRetroactivoMesI As DTOVencBaseRetroactivo = _Vencimento.Vencimento_RubricaPrincipal.Tabela_Retroactivos.FirstOrDefault(Function(x) x.Mes = _mes._NumeroMes)
                    ' Months without a retroactive line in this payslip are left untouched.
                    If _itemRetroactivoMesI Is Nothing Then
                        Continue For
                    End If

                    'obter valor a actualizar
                    Dim fixavalor As Double = _mes._ValorDiferenca

                    'actualizar ano anterior
                    If fixavalor < 0 Then
                        _itemRetroactivoMesI.Valor_Fixo = -1 * fixavalor
                        _itemRetroactivoMesI.Sinal_Positivo = False
                    Else
                        _itemRetroactivoMesI.Valor_Fixo = fixavalor
                        _itemRetroactivoMesI.Sinal_Positivo = True
                    End If

                    'EDITAR IRS
                    Dim _TaxaIRS As Double = UtilVencService.DaTaxaIRSFuncionario(_Venc._FKPessoal, False, Ano, Arredonda(_itemRetroactivoMesI.Vencimento_Mes + fixavalor, 2))
                    Dim _Desconto As Double = Arredonda((_itemRetroactivoMesI.Vencimento_Mes + fixavalor) * _TaxaIRS, 0)

                    'actualizar retroactivos
                    _itemRetroactivoMesI.Total_RetroactivoMes = Arredonda(fixavalor, 2)
                    If fixavalor <> 0 Then
                        _itemRetroactivoMesI.IRS_ADescontar = _Desconto
                    End If
                Next

                'actualizar total retroactivo
                Dim _TosybeNiaactivosMes As Double = 0
                Dim _TosybeNiaactivosIRS As Double = 0

                ' Sums every line in the table, including months not in _ListaMeses. The IRS total
                ' is read from IRS_Diferenca as loaded, since the loop above only changes
                ' IRS_ADescontar.
                For Each _retroativo In _Vencimento.Vencimento_RubricaPrincipal.Tabela_Retroactivos
                    _TosybeNiaactivosMes += _retroativo.Total_RetroactivoMes
                    _TosybeNiaactivosIRS += _retroativo.IRS_Diferenca
                Next

                'actualizar total valor retroactivo
                _TosybeNiaactivosMes = Arredonda(_TosybeNiaactivosMes, 2)
                _TosybeNiaactivosIRS = Arredonda(_TosybeNiaactivosIRS, 2)

                'actualizar componente principal
                _Vencimento.Vencimento_RubricaPrincipal.Total_Retroactivos = _TosybeNiaactivosMes
                _Vencimento.Vencimento_RubricaPrincipal.Total_DiferencaIRS = _TosybeNiaactivosIRS

                'actualizar valor principal
                Dim _valorprincipal As Double = Arredonda(_Vencimento.Vencimento_RubricaPrincipal.Valor_Processar + _Vencimento.Vencimento_RubricaPrincipal.Total_Retroactivos, 2)

                'obter linha principal
                Dim _abonoPrincipal As DTOVencimentoAbono = _Vencimento.Vencimentos_Abonos.FirstOrDefault(Function(x) Not x.Abono_Retroactivo AndAlso x.Tipo_Abono = 1)
                If _abonoPrincipal Is Nothing Then
                    Continue For
                End If

                'actualizar valor
                _abonoPrincipal.Valor_Abono = _valorprincipal

                'verificar rubricas desbloqueadas e anormais
                ActualizaDescontos_DL10B2020(_Vencimento,
                                        _Venc._FKVencimentoParaCorrigir, _Venc._FKPessoal, fDocente, Ano, Mes, _multiMoeda, _TBRubricasUsadas)

                'actualizar total
                Dim _TotalAbonos As Double = 0
                Dim _TotalDescontos As Double = 0
                For Each _item As DTOVencimentoAbono In _Vencimento.Vencimentos_Abonos
                    _TotalAbonos += _item.Valor_Abono
                Next

                ' A payslip is added once per Tipo_Desconto 4 discount it holds. Two such
                ' discounts would add the same DadosFunc twice.
                For Each _item As DTOVencimentoDesconto In _Vencimento.Vencimentos_Descontos
                    If _item.Tipo_Desconto = 4 Then
                        LVencimentosFuncionario.Add(_Vencimento.Vencimentos_DadosFunc)
                    End If
                    _TotalDescontos += _item.Valor_Desconto
                Next

                'actualizar totais
                _Vencimento.Vencimentos_DadosFunc.Total_Abonos = Arredonda(_TotalAbonos, 2)
                _Vencimento.Vencimentos_DadosFunc.Total_Descontos = Arredonda(_TotalDescontos, 2)
                ' The amount to receive is rounded abonos minus rounded-to-2 discounts, both taken
                ' from the raw sums above.
                _Vencimento.Vencimentos_DadosFunc.Total_Receber = Arredonda(_TotalAbonos - _TotalDescontos, 2)

                'gravar vencimento
                VencimentSRV.SaveVencimento(1, TipoLog, fDocente, True, _Vencimento, False, UtilizadorLOG, _multiMoeda, False, NIFEscola, False, 0)

                'guardar registo
                _GlobalService.SaveRegistoLOG(Ano, UCase(TipoLog), "Recalculou_vencimento_PK:" & _Venc._FKVencimentoParaCorrigir & " ## Nome:" & _Venc._Nome & "", Nothing, UtilizadorLOG)
            Next

            'create CGA00
            If LVencimentosFuncionario.Count > 0 Then
                Dim _AuxiliosService As New AuxiliosService
                _AuxiliosService.CreateCodigosCGA00(
                    LVencimentosFuncionario, Ano, Mes, UtilizadorLOG, TipoLog, True, (New Date(2020, 1, 1)).Date)
            End If
        End Sub
    End Class
End Namespace
