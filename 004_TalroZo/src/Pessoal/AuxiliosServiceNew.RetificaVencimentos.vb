' Applies a one-off correction to payroll records (Vencimentos) listed in a temporary table, and
' to the IRS, discount, guia and fund-request records that depend on them.
' GetVencimentosParaIRSRetroSetOut2024 reads the candidate rows into DTOs and makes sure the
' JaAplicouCorrecao column exists. RetificaVencimentos_IRSRetroSetOut2024 takes that list and
' first snapshots the affected discount lines into Tmp_RetifIRSSETOUT2024. It then subtracts each
' entry's _ValorSepa from every dependent record, marks the temporary row, logs the run and
' rebuilds the IRS file. RetifVenc_IRSRetroSetOut2024_ReqResumo_Recibo runs afterwards and depends
' on that snapshot table: it settles small rounding gaps on recibos and lowers IRS rates
' recomputed from the corrected totals.
Imports System.Linq
Imports i9.Services
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.Entities
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports EM.ModuloComunicacoes.V2.DTO

Namespace Pessoal

    Partial Public Class AuxiliosServiceNew

#Region "Retifica Vencimentos leituras Aux.IRSRetroSetOut2024"

        ''' <summary>
        ''' Returns an empty list when Tmp_IRSSETOUT2024 does not exist or has no undeleted rows
        ''' that join to a Vencimento. Rows already marked JaAplicouCorrecao are still returned,
        ''' because the flag is only copied into the DTO.
        ''' </summary>
        Public Function GetVencimentosParaIRSRetroSetOut2024() As List(Of DTOPessoalCorrIRSSetOut2024)
            Dim l As New List(Of DTOPessoalCorrIRSSetOut2024)
            Dim _NomeTabela As String = "Tmp_IRSSETOUT2024"

            Dim SQL As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" + _NomeTabela + "')"
            Dim dt As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            If dt.Rows.Count = 0 Then
                Return l
            End If
            ' On first use this adds the flag column and sets existing rows to 0. The UPDATE near
            ' the end of RetificaVencimentos_IRSRetroSetOut2024 needs the column, so this method
            ' must run before that one on a fresh table.
            CriaCampo("JaAplicouCorrecao", _NomeTabela, "BIT NULL", "0")

            ' Takes every temporary column plus three Vencimento columns. ModifiedOn is aliased to
            ' UltimaAlteracaoVencimento so it cannot collide with a ModifiedOn column in the
            ' temporary table.
            SQL = "SELECT dbo." + _NomeTabela + ".*, " + DALPESSOAL.Vencimento.TotalDescontosColumn.QualifiedName + ", " + DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName + ", " + DALPESSOAL.Vencimento.ModifiedOnColumn.QualifiedName + " AS UltimaAlteracaoVencimento "

            ' The inner join drops temporary rows whose PKVencimento has no matching Vencimento,
            ' so those rows never reach the list.
            SQL = SQL + "FROM dbo." + _NomeTabela + " INNER JOIN Vencimentos ON PK_Vencimento = PKVencimento "
            SQL = SQL + "WHERE (dbo." + _NomeTabela + ".DeletedOn IS NULL) "
            Dim dtVencs As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            If dtVencs.Rows.Count = 0 Then
                Return l
            End If
            For Each dr As DataRow In dtVencs.Rows
                Dim PKTmp As Integer = dr.Try("PK", 0)
                Dim PKVenc As Integer = dr.Try("PKVencimento", 0)
                Dim Nome As String = dr.Try("Nome", "")
                Dim NumProcesso As Integer = dr.Try("Processo", 0)
                Dim DifTotal, ValorSepa As Double
                DifTotal = dr.Try("DifFinalSepa", 0.0)
                ' Only differences above 50 are kept. A missing DifFinalSepa reads as 0 and is
                ' skipped, as is 50.00, while 50.01 is kept.
                If DifTotal <= 50 Then
                    Continue For
                End If
                Dim TotalDescontos As Double = dr.Try("TotalDescontos", 0.0)
                Dim TotalReceber As Double = dr.Try("TotalReceber", 0.0)

                ' ValorSepa is the amount RetificaVencimentos_IRSRetroSetOut2024 later subtracts
                ' from or adds to every dependent record as x._ValorSepa.
                ValorSepa = dr.Try("ValorDescontoDoTributavel_Atual", 0.0)

                ' Preview values are computed from DifTotal and rounded to 2 decimals. Example:
                ' ValorSepa 120, DifTotal 80, TotalDescontos 500 and TotalReceber 1500 give
                ' DifParaGuardar 40, TotalGuardar 420 and TotReceberGuardar 1580.
                Dim DifParaGuardar As Double = UtilService.Arredonda(ValorSepa - DifTotal, 2)
                Dim TotalGuardar As Double = UtilService.Arredonda(TotalDescontos - DifTotal, 2)
                Dim TotReceberGuardar As Double = UtilService.Arredonda(TotalReceber + DifTotal, 2)

                Dim JaCorrigido As Boolean = dr.Try("JaAplicouCorrecao", False)
                ' A missing modification stamp falls back to a fixed early date, and the time part
                ' is dropped.
                Dim DataAlteracao As Date = dr.Try("UltimaAlteracaoVencimento", New Date(1900, 1, 1)).Date
                l.Add(New DTOPessoalCorrIRSSetOut2024(PKTmp, PKVenc, NumProcesso, Nome, DifTotal, ValorSepa, DifParaGuardar, TotalDescontos, TotalGuardar, TotalReceber, TotReceberGuardar, DataAlteracao, JaCorrigido))
            Next
            Return l
        End Function

        ''' <summary>
        ''' Expects the list built by GetVencimentosParaIRSRetroSetOut2024, and PBar may be Nothing.
        ''' Each entry is saved entity by entity with UtilizadorLOG. UtilizadorTMP is used only for
        ''' the final log record.
        ''' </summary>
        Public Sub RetificaVencimentos_IRSRetroSetOut2024(ByVal L As List(Of DTOPessoalCorrIRSSetOut2024), UtilizadorLOG As String, UtilizadorTMP As String, PBar As MilaLia.Core.[Shared].ProgressReporter)
            Dim SQL As String = ""

            If L.Count = 0 Then Exit Sub
            Dim TotalVencs As Integer = L.Count
            If PBar IsNot Nothing Then
                ' The range runs from 1 to Count+1 because i starts at 1 and is reported before it
                ' is incremented. The last report therefore equals TotalVencs.
                PBar.SetMinMax(1, TotalVencs + 1)
            End If
            Dim i As Integer = 1

            ' These distinct PKs fill the snapshot's IN list and the log message.
            Dim listPKVencimentos As List(Of Integer) = (From x In L Select x._PKVencimento).Distinct.ToList

            'Verifica se existe tabela para Retificacoes
            Dim _NomeTabela As String = "Tmp_RetifIRSSETOUT2024"
            SQL = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" + _NomeTabela + "')"
            Dim dtRetif As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            ' The snapshot is created only when the table is missing. Later calls reuse the first
            ' snapshot, so list entries whose vencimento was not in that first run find no row
            ' below and are skipped.
            If dtRetif.Rows.Count = 0 Then
                'Cria Tabela para retificacoes
                SQL = "SELECT Vencimentos.PK_Vencimento, Vencimentos.TotalDescontos, Vencimentos.TotalReceber, VencimentosDescontos.PK_VencimentoDesconto, VencimentosDescontos.Valor, Pessoal.DOCENTE, Vencimentos.FonteFinanciamento, Vencimentos.ModifiedON AS UltimaAlteracaoVencimento, "
                SQL = SQL + "CAST(NULL AS DATETIME) AS DeletedON, CAST('' AS VARCHAR(100)) AS DeletedBY "
                SQL = SQL + "INTO dbo." + _NomeTabela + " "
                SQL = SQL + "FROM VencimentosDescontos INNER JOIN "
                SQL = SQL + "Vencimentos ON VencimentosDescontos.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
                SQL = SQL + "Descontos ON VencimentosDescontos.FK_Desconto = Descontos.PK_Desconto INNER JOIN "
                SQL = SQL + "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
                SQL = SQL + "WHERE (Descontos.TipoDesconto = 5) AND (Vencimentos.PK_Vencimento IN " + UtilService.BuildIN(listPKVencimentos) + ")"
                X(BdItem.GalmelioPessoal, SQL)
            End If

            SQL = "SELECT * FROM dbo." + _NomeTabela + " WHERE DeletedON IS NULL"
            Dim dtVencs As DataTable = Q(BdItem.GalmelioPessoal, SQL)

            'Ir Buscar PK da Guia
            SQL = "SELECT PK_GuiaVencimento FROM GuiasVencimentos WHERE YEAR(DataGuia) = 2024 AND MONTH(DataGuia) = 11 AND FK_Desconto = 3 ORDER BY Valor Desc"
            Dim FkGuia As Integer = 0
            Dim dtGuias As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            If dtGuias.Rows.Count > 0 Then
                FkGuia = dtGuias.Rows(0).Try("PK_GuiaVencimento", 0)
            End If

            'valores Resumo
            SQL = "SELECT PK_RequisicaoFundos, FonteFinanciamento FROM RequisicaoFundos WHERE (Ano = 2024) AND (Mes = 11)"
            Dim dtReqFundos As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            Dim listIds As New List(Of Integer)
            If dtReqFundos.Rows.Count > 0 Then
                listIds = dtReqFundos.ColumnAsList("PK_RequisicaoFundos")
            End If
            ' These start as empty tables, so the Select calls in the loop find nothing when there
            ' are no requests for the period.
            Dim dtResumos As New DataTable
            Dim dtRecibos As New DataTable
            If listIds.Count > 0 Then
                'resumoodesconto
                SQL = "SELECT PK_RequisicaoFundosResumo, FK_RequisicaoFundos FROM RequisicaoFundosResumo WHERE (Fk_RequisicaoFundos IN " + UtilService.BuildIN(listIds) + ") AND (TipoRegisto = 20) AND (DeletedON IS NULL) "
                dtResumos = Q(BdItem.GalmelioPessoal, SQL)

                'recibo
                SQL = "SELECT PK_RequisicaoFundosResumo, FK_RequisicaoFundos FROM RequisicaoFundosResumo WHERE (Fk_RequisicaoFundos IN " + UtilService.BuildIN(listIds) + ") AND (TipoRegisto = 10) AND (DeletedON IS NULL) "
                dtRecibos = Q(BdItem.GalmelioPessoal, SQL)

            End If

            ' The message lists every requested PK, even entries later skipped. It is written only
            ' if at least one entry was processed.
            Dim Msg As String = "Correu o auxilio PKVencs:" + listPKVencimentos.ToCsv()

            Dim ExecutouAlgoNoVenc As Boolean = False
            'Corrige valores nos descontos, vencimentos, guias resumo

            For Each x As DTOPessoalCorrIRSSetOut2024 In L

                If PBar IsNot Nothing Then
                    PBar.ReportProgress(i, x._NumeroProcesso & " - " & x._Nome & " (" & i & " de " & TotalVencs & ")")
                End If
                i += 1

                'apanha dr de vencimento associado ao desconto de IRS
                Dim drVenc As DataRow() = dtVencs.Select("PK_Vencimento = " & x._PKVencimento & "")
                If drVenc Is Nothing OrElse drVenc.Count = 0 Then
                    Continue For
                End If

                Dim DocenteStr As String = drVenc(0).Try("Docente", "")
                Dim FonteFin As Integer = drVenc(0).Try("FonteFinanciamento", 0)

                ' MaxValue acts as "no rate": when there is no IRS record or the taxable amount is
                ' 0, no rate can be greater, so the rates on vdi and ve stay unchanged.
                Dim TaxaCalculada As Double = Double.MaxValue

                'VencimentosDescontosIRS
                Dim vdi As DALPESSOAL.VencimentosDescontosIR = New DALPESSOAL.VencimentosDescontosIR(DALPESSOAL.VencimentosDescontosIR.Columns.Fk_Vencimento, x._PKVencimento)
                ' The IRS record is looked up by Fk_Vencimento, and IsNew means none was found.
                If Not vdi.IsNew Then

                    ' Example: DescontoCorrenteAno 900 minus ValorSepa 120 gives 780. With
                    ' ValorTributavelCorrenteAno 6000, TaxaCalculada is 0.13. Rates are only ever
                    ' lowered to this value, never raised.
                    vdi.DescontoCorrenteAno = CInt(vdi.DescontoCorrenteAno - x._ValorSepa)

                    Dim ValorTribCorrAno As Double = vdi.ValorTributavelCorrenteAno
                    If ValorTribCorrAno <> 0 Then
                        TaxaCalculada = UtilService.Arredonda(vdi.DescontoCorrenteAno / ValorTribCorrAno, 4)
                    End If

                    If vdi.TaxaAplicadaCorrenteAno > TaxaCalculada Then
                        vdi.TaxaAplicadaCorrenteAno = TaxaCalculada
                    End If

                    vdi.Save(UtilizadorLOG)

                End If

                'Descontos
                Dim PKVencDesconto As Integer = drVenc(0).Try("PK_VencimentoDesconto", 0)
                ' The PK comes from the snapshot and falls back to 0 when the column is empty.
                ' CInt rounds the result to a whole number, so 245.60 - 120 stores 126.
                Dim dd As DALPESSOAL.VencimentosDesconto = New DALPESSOAL.VencimentosDesconto(PKVencDesconto)
                If Not dd.IsNew Then

                    dd.Valor = CInt(dd.Valor - x._ValorSepa)
                    dd.Save(UtilizadorLOG)

                End If

                'Vencimentos
                Dim ve As DALPESSOAL.Vencimento = New DALPESSOAL.Vencimento(x._PKVencimento)
                If Not ve.IsNew Then

                    ' The discount amount moves from TotalDescontos into TotalReceber, rounded to
                    ' 2 decimals. For example, 500/1500 with 120 becomes 380/1620.
                    ve.TotalDescontos = UtilService.Arredonda(ve.TotalDescontos - x._ValorSepa, 2)
                    ve.TotalReceber = UtilService.Arredonda(ve.TotalReceber + x._ValorSepa, 2)

                    'Altera taxa de IRS
                    If ve.TaxaIRSVencimento > TaxaCalculada Then
                        ve.TaxaIRSVencimento = TaxaCalculada
                    End If
                    If ve.TaxaIRSParaRetroactivo > TaxaCalculada Then
                        ve.TaxaIRSParaRetroactivo = TaxaCalculada
                    End If

                    ve.Save(UtilizadorLOG)

                End If

                If FkGuia <> 0 Then
                    ' The same guia row is reloaded and saved for each entry, so the subtractions
                    ' add up across the whole list.
                    Dim guia As New DALPESSOAL.GuiasVencimento(FkGuia)
                    ' Fonte 311017 adjusts the FF111 fields, 443017 adjusts FF242, and any other
                    ' value, including a missing fonte read as 0, adjusts FF123. Valor is lowered
                    ' in every branch. Docente "S" after Trim goes to the _D field, and anything
                    ' else goes to _Nd.
                    Select Case FonteFin
                        Case 311017
                            guia.FF111Valor = CInt(guia.FF111Valor - x._ValorSepa)
                            guia.Valor = CInt(guia.Valor - x._ValorSepa)
                            If Trim(DocenteStr) = "S" Then
                                guia.FF111Valor_D = CInt(guia.FF111Valor_D - x._ValorSepa)
                            Else
                                guia.FF111Valor_Nd = CInt(guia.FF111Valor_Nd - x._ValorSepa)
                            End If
                        Case 443017
                            guia.FF242Valor = CInt(guia.FF242Valor - x._ValorSepa)
                            guia.Valor = CInt(guia.Valor - x._ValorSepa)
                            If Trim(DocenteStr) = "S" Then
                                guia.FF242Valor_D = CInt(guia.FF242Valor_D - x._ValorSepa)
                            Else
                                guia.FF242Valor_Nd = CInt(guia.FF242Valor_Nd - x._ValorSepa)
                            End If
                        Case Else
                            guia.FF123Valor = CInt(guia.FF123Valor - x._ValorSepa)
                            guia.Valor = CInt(guia.Valor - x._ValorSepa)
                            If Trim(DocenteStr) = "S" Then
                                guia.FF123Valor_D = CInt(guia.FF123Valor_D - x._ValorSepa)
                            Else
                                guia.FF123Valor_Nd = CInt(guia.FF123Valor_Nd - x._ValorSepa)
                            End If
                    End Select
                    guia.Save(UtilizadorLOG)
                End If

                'Resumos
                Dim drRQFundos() As DataRow = dtReqFundos.Select("FonteFinanciamento = " & FonteFin)
                If drRQFundos IsNot Nothing AndAlso drRQFundos.Count > 0 Then
                    Dim IdReq As Integer = drRQFundos(0).Try("PK_RequisicaoFundos", 0)
                    'resumo desconto
                    Dim drResumoDesc() As DataRow = dtResumos.Select("FK_RequisicaoFundos = " & IdReq)
                    If drResumoDesc IsNot Nothing AndAlso drResumoDesc.Count > 0 Then
                        Dim idResumo As Integer = drResumoDesc(0).Try("PK_RequisicaoFundosResumo", 0)
                        Dim reqResumo As DALPESSOAL.RequisicaoFundosResumo = New DALPESSOAL.RequisicaoFundosResumo(idResumo)
                        If Not reqResumo.IsNew Then
                            reqResumo.ValorEntradaFC = CInt(reqResumo.ValorEntradaFC - x._ValorSepa)
                            reqResumo.Save(UtilizadorLOG)
                        End If
                    End If
                    'recibo
                    Dim drRecibo() As DataRow = dtRecibos.Select("FK_RequisicaoFundos = " & IdReq)
                    If drRecibo IsNot Nothing AndAlso drRecibo.Count > 0 Then
                        Dim idResumo As Integer = drRecibo(0).Try("PK_RequisicaoFundosResumo", 0)
                        Dim reqResumo As DALPESSOAL.RequisicaoFundosResumo = New DALPESSOAL.RequisicaoFundosResumo(idResumo)
                        If Not reqResumo.IsNew Then
                            ' The recibo is raised and rounded to 2 decimals, while the desconto
                            ' resumo above is lowered with CInt. Together they shift the same
                            ' amount between the two rows.
                            reqResumo.ValorEntradaFC = UtilService.Arredonda(reqResumo.ValorEntradaFC + x._ValorSepa, 2)
                            reqResumo.Save(UtilizadorLOG)
                        End If
                    End If

                End If

                ' The temporary row is flagged through a parameter, so a rerun shows the entry as
                ' corrected. This relies on the column that CriaCampo added.
                SQL = "UPDATE dbo.Tmp_IRSSETOUT2024 SET JaAplicouCorrecao = 1 WHERE (PK = @PK)"
                MilaLia.Core.SQL.X(BdItem.GalmelioPessoal, SQL, Parameter("PK", x._PKTabelaTMP))

                ' This is set once an entry passes the snapshot lookup, whether or not any entity
                ' was found and saved.
                ExecutouAlgoNoVenc = True

            Next

            ' Logging and IRS file handling happen once, after the loop. The file found for the
            ' period is deleted, and DaFicheiroIRS is then called with the same period arguments,
            ' so it sees the values saved above.
            If ExecutouAlgoNoVenc = True Then
                'Cria registo em Log
                Dim tg As New TabelasGeraisService
                tg.SaveRegistoLOG(2024, "RetificaVencimentos_IRSRetroSetOut2024", Msg, Nothing, UtilizadorTMP)

                'Apaga IRS
                Dim irs As New IRSService
                Dim PKFic As Integer = irs.DaIDFicheiroIRS(1, 2024, 11)
                irs.ApagaFicheiroIRS(PKFic, UtilizadorLOG, "APAGOU (Recalcular) AUX.IRSRetroSetOut2024")
                irs.DaFicheiroIRS(1, 2024, 11, False, UtilizadorLOG, False)
            End If

        End Sub

        ''' <summary>
        ''' Exits at once unless Tmp_RetifIRSSETOUT2024 exists, so
        ''' RetificaVencimentos_IRSRetroSetOut2024 must have run first. It then makes two
        ''' independent passes: recibo amounts per fund request, and IRS rates per snapshot
        ''' vencimento.
        ''' </summary>
        Public Sub RetifVenc_IRSRetroSetOut2024_ReqResumo_Recibo(UtilizadorLOG As String)
            Dim SQL As String = ""
            'Vai atualizar valores no recibo.valorEntradaFC e TaxaIRSVencimento/ParaRetroactivo do Vencimento
            Dim _NomeTabela As String = "Tmp_RetifIRSSETOUT2024"
            SQL = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" + _NomeTabela + "')"
            Dim dtRetif As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            If dtRetif.Rows.Count = 0 Then
                Exit Sub
            End If

            SQL = "SELECT PK_RequisicaoFundos, FonteFinanciamento FROM RequisicaoFundos WHERE (Ano = 2024) AND (Mes = 11) "
            Dim dtReqFundos As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            Dim listIds As New List(Of Integer)
            If dtReqFundos.Rows.Count > 0 Then
                listIds = dtReqFundos.ColumnAsList("PK_RequisicaoFundos")
            End If
            Dim dtRecibos As New DataTable
            If listIds.Count > 0 Then
                'recibo
                SQL = "SELECT PK_RequisicaoFundosResumo, FK_RequisicaoFundos FROM RequisicaoFundosResumo WHERE (Fk_RequisicaoFundos IN " + UtilService.BuildIN(listIds) + ") AND (TipoRegisto = 10) AND (DeletedON IS NULL) "
                dtRecibos = Q(BdItem.GalmelioPessoal, SQL)

            End If

            ' For each request, the accounting liquid total for its fonte is compared with the
            ' recibo's ValorEntradaFC. Only non-zero gaps strictly between -1 and 1 are
            ' overwritten. For example, a liquid total of 10000.40 against 10000 is replaced,
            ' while a gap of exactly 1 is left alone.
            For Each drPart As DataRow In dtReqFundos.Rows

                Dim IdReq As Integer = drPart.Try("PK_RequisicaoFundos", 0)
                Dim idFF As Integer = drPart.Try("FonteFinanciamento", 0)
                'recibo
                Dim drRecibo() As DataRow = dtRecibos.Select("FK_RequisicaoFundos = " & IdReq)
                If drRecibo IsNot Nothing AndAlso drRecibo.Count > 0 Then
                    Dim idResumo As Integer = drRecibo(0).Try("PK_RequisicaoFundosResumo", 0)
                    Dim reqResumo As DALPESSOAL.RequisicaoFundosResumo = New DALPESSOAL.RequisicaoFundosResumo(idResumo)
                    If Not reqResumo.IsNew Then

                        'Ler valor do areceber em contabilidade
                        Dim cs As New ContabilidadePOCEService
                        ' This makes one accounting query per recibo found, using the request's
                        ' fonte and the fixed period.
                        Dim TotReq As ContabilidadePOCEService.DtoIGEFETotaisReqFundosPessoal = cs.GetTotaisLiqDesc_ReqFundos_Pessoal_IGEFE(2024, 11, idFF)
                        Dim DifTot As Double = TotReq._Liquido - reqResumo.ValorEntradaFC

                        If DifTot <> 0 Then
                            'mudar apenas se diferença for < E1 (é arrendondamento)
                            If DifTot > -1 AndAlso DifTot < 1 Then
                                reqResumo.ValorEntradaFC = TotReq._Liquido
                                reqResumo.Save(UtilizadorLOG)
                            End If
                        End If


                    End If
                End If
            Next

            'Corrige taxa irs nos vencimentos
            SQL = "Select PK_Vencimento FROM dbo.Tmp_RetifIRSSETOUT2024 WHERE (DeletedON IS NULL) "
            Dim dtVencs As DataTable = Q(BdItem.GalmelioPessoal, SQL)
            Dim listVencs As List(Of Integer) = New List(Of Integer)
            If dtVencs.Rows.Count > 0 Then
                listVencs = dtVencs.ColumnAsList("PK_Vencimento")
            Else
                Exit Sub
            End If

            ' All IRS records for the snapshot vencimentos are loaded in one query and then
            ' matched in memory per vencimento.
            SQL = "SELECT PK_VencimentoDescontoIRS, FK_Vencimento, ValorTributavelCorrenteAno, DescontoCorrenteAno FROM VencimentosDescontosIRS WHERE (FK_Vencimento in " + UtilService.BuildIN(listVencs) + ")"
            Dim dtVDis As DataTable = Q(BdItem.GalmelioPessoal, SQL)

            For Each x As Integer In listVencs

                ' The first IRS record per vencimento is used. A zero taxable amount, or a
                ' computed rate of 0, leaves both tables untouched.
                Dim drVDi() As DataRow = dtVDis.Select("FK_Vencimento = " & x)
                If drVDi IsNot Nothing AndAlso drVDi.Count > 0 Then
                    Dim ValorTribCorrAno As Double = drVDi(0).Try("ValorTributavelCorrenteAno", 0.0)
                    Dim DescontoCorrenteAno As Double = drVDi(0).Try("DescontoCorrenteAno", 0.0)
                    Dim PKVDI As Integer = drVDi(0).Try("PK_VencimentoDescontoIRS", 0)
                    If ValorTribCorrAno <> 0 Then
                        ' The rate is recomputed from the stored values, which were already
                        ' corrected. For example, 780 / 6000 gives 0.13, rounded to 4 decimals.
                        Dim TaxaCalc As Double = UtilService.Arredonda(DescontoCorrenteAno / ValorTribCorrAno, 4)
                        If TaxaCalc <> 0 Then
                            'Modificar taxas no vencimento
                            Dim ve As DALPESSOAL.Vencimento = New DALPESSOAL.Vencimento(x)
                            If Not ve.IsNew Then
                                ' The original rate is captured before it is lowered, so the retro
                                ' rate follows only when it equalled that original. For example,
                                ' with vencimento 0.15, retro 0.15 and calculated 0.13, both
                                ' become 0.13. A retro rate of 0.10 stays.
                                Dim TaxaOriginal As Double = ve.TaxaIRSVencimento
                                Dim SalvarVenc As Boolean = False
                                If ve.TaxaIRSVencimento > TaxaCalc Then
                                    ve.TaxaIRSVencimento = TaxaCalc
                                    SalvarVenc = True
                                End If

                                If ve.TaxaIRSParaRetroactivo = TaxaOriginal AndAlso ve.TaxaIRSParaRetroactivo > TaxaCalc Then
                                    SalvarVenc = True
                                    ve.TaxaIRSParaRetroactivo = TaxaCalc
                                End If

                                ' The vencimento is saved only when one of its rates actually went
                                ' down.
                                If SalvarVenc = True Then
                                    ve.Save(UtilizadorLOG)
                                End If

                            End If

                            'Modificar taxas em VencimentosDescontosIR
                            Dim vdi As DALPESSOAL.VencimentosDescontosIR = New DALPESSOAL.VencimentosDescontosIR(PKVDI)
                            If Not vdi.IsNew Then
                                If vdi.TaxaAplicadaCorrenteAno > TaxaCalc Then
                                    vdi.TaxaAplicadaCorrenteAno = TaxaCalc
                                    vdi.Save(UtilizadorLOG)
                                End If

                            End If

                        End If
                    End If
                End If
            Next

        End Sub

#Region "funçoes local auxiliares"

        ''' <summary>
        ''' Parameterised lookup in INFORMATION_SCHEMA.COLUMNS. It matches on table and column name
        ''' only, regardless of schema.
        ''' </summary>
        Private Function VerificaExisteCampo(ByVal nomeTabela As String, ByVal campo As String) As Boolean
            Dim SQL As String = "SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME = @nomeTabela) AND (COLUMN_NAME = @campo)"

            Using dt As DataTable = Q(BdItem.GalmelioPessoal, SQL, Parameter("nomeTabela", nomeTabela), Parameter("campo", campo))
                Return dt.Rows.Count > 0
            End Using
        End Function

        ''' <summary>
        ''' Returns False and changes nothing when the column already exists. Otherwise it adds the
        ''' column and returns True. The table, column and type are concatenated into the DDL, so
        ''' callers pass fixed identifiers.
        ''' </summary>
        Private Function CriaCampo(campo As String, tabela As String, tipo As String, Optional defaultValue As Object = Nothing) As Boolean
            If VerificaExisteCampo(tabela, campo) Then
                Return False
            Else
                X(BdItem.GalmelioPessoal, "ALTER TABLE " + tabela + " ADD " + campo + " " + tipo)
                If defaultValue IsNot Nothing Then
                    ' Both {1} placeholders take the column name, and the value travels as @valor.
                    ' For example, JaAplicouCorrecao on Tmp_IRSSETOUT2024 with "0" sets only the
                    ' rows that are NULL.
                    Dim sql = "UPDATE {0} SET {1} = @valor WHERE {1} IS NULL".FormatWith(tabela, campo, defaultValue)
                    X(BdItem.GalmelioPessoal, sql, 120, {Parameter("valor", defaultValue)}.ToList())
                End If

                Return True
            End If
        End Function

#End Region

#End Region

    End Class

End Namespace
