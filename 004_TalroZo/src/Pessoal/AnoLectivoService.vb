' Keeps the table of civil and school years: it reads which civil year and which school year are
' active, saves edited year rows, and creates a new civil year. Saving copies each DTO onto its
' row, writes a log entry when an existing row's active flag changes, and stores all rows in one
' batch at the end. Creating a year runs a chain of per-year table updates, inserts the year row
' as inactive, and, for the current or a later year only, applies a fixed block of corrections for
' that year. No state is kept between calls; everything goes through the database.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Namespace Pessoal
    Partial Public Class AnoLectivoService
        ''' <summary>
        ''' Loads the row whose Activo column is True. IsNew means no row matched, and then the
        ''' fixed fallback year is returned instead of failing.
        ''' </summary>
        Public Function DaAnoCivilActivo() As Integer
            Dim AnoActivo As New VencimentosAnosCivi(VencimentosAnosCivi.Columns.Activo, True)
            If AnoActivo.IsNew Then
                Return 2008
            Else
                Return AnoActivo.Ano
            End If
        End Function
        ''' <summary>
        ''' Works like DaAnoCivilActivo but matches on AnoLectivoActivo and returns the school-year
        ''' text, such as "2008/2009" when no row is active.
        ''' </summary>
        Public Function DaAnoLectivoActivo() As String
            Dim AnoActivo As New VencimentosAnosCivi(VencimentosAnosCivi.Columns.AnoLectivoActivo, True)
            If AnoActivo.IsNew Then
                Return "2008/2009"
            Else
                Return AnoActivo.AnoLectivo
            End If
        End Function

        ''' <summary>
        ''' Each DTO is matched to a row by PK_AnoCivilVencimentos. A key with no row gives an IsNew
        ''' record, which is filled and added like the others. Nothing is written until the loop
        ''' ends and BatchSave runs. An empty list reaches BatchSave with an empty collection.
        ''' </summary>
        Public Sub GravaDadosAnosCivisLectivos(DTO As List(Of DTOAnoLectivoAnoCivil), UtilizadorLOG As String)
            Dim _DatasDestaEscola As New VencimentosAnosCiviCollection
            For Each MyDTO In DTO
                Dim MyLectivo As New VencimentosAnosCivi(MyDTO.PK_AnoCivilVencimentos)
                ' Only rows that already exist are compared, so inserting a new year never writes
                ' an activation log entry.
                If Not MyLectivo.IsNew Then
                    ' For example, a stored Activo of False and a DTO value of True logs "2024 »
                    ' Ativo na BD: False; Ativo a Gravar: True". VB turns the Booleans into
                    ' True/False text when concatenating.
                    If MyLectivo.Activo <> MyDTO.AnoCivil_Activo Then
                        Dim _LogService As New TabelasGeraisService
                        _LogService.SaveRegistoLOG(MyDTO.AnoCivil, "ATIVACAO ANO CIVIL", MyDTO.AnoCivil & " » Ativo na BD: " & MyLectivo.Activo & "; Ativo a Gravar: " & MyDTO.AnoCivil_Activo & "", , UtilizadorLOG)
                    End If

                    ' The stored school-year flag can be empty. In that case no school-year log
                    ' entry is written, even when the DTO sets the flag.
                    If MyLectivo.AnoLectivoActivoHasValue Then
                        If MyLectivo.AnoLectivoActivo <> MyDTO.AnoLectivo_Activo Then
                            Dim _LogService As New TabelasGeraisService
                            _LogService.SaveRegistoLOG(MyDTO.AnoCivil, "ATIVACAO ANO LETIVO", MyDTO.AnoLectivo & " » Ativo na BD: " & MyLectivo.AnoLectivoActivo & "; Ativo a Gravar: " & MyDTO.AnoLectivo_Activo & "", , UtilizadorLOG)
                        End If
                    End If
                End If
                ' Every field is overwritten from the DTO, whether or not it changed and whether
                ' the row is new or existing.
                MyLectivo.Ano = MyDTO.AnoCivil
                MyLectivo.Activo = MyDTO.AnoCivil_Activo
                MyLectivo.AnoLectivo = MyDTO.AnoLectivo
                MyLectivo.AnoLectivoActivo = MyDTO.AnoLectivo_Activo
                _DatasDestaEscola.Add(MyLectivo)
            Next
            ' All rows are saved in a single batch call under the same user.
            _DatasDestaEscola.BatchSave(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' The order matters: all table updates run first, then the year row is inserted, then the
        ''' year-specific corrections. If any earlier step throws, the later ones are not reached.
        ''' </summary>
        Public Sub CriaNovoAnoCivil(IDEscola As Integer, AnoCivil As Integer, LogUtilizadorIP As String, EscolaContinente As Boolean)

            ActualizaTabelasIRS(AnoCivil, LogUtilizadorIP)
            ActualizaTabelasIRT(AnoCivil, LogUtilizadorIP)
            ActualizaTabelasIRSMutuoAcordo(AnoCivil, LogUtilizadorIP)
            ActualizaTabelaActividade(AnoCivil, LogUtilizadorIP)
            ActualizaTabelaFeriados(AnoCivil, LogUtilizadorIP)
            ActualizaTabelaFeriasPorAno(AnoCivil, LogUtilizadorIP)
            ActualizaTabelaAvaliacaoDesempenho(AnoCivil, LogUtilizadorIP)
            ActualizaTabelasGerais(IDEscola, AnoCivil, LogUtilizadorIP)
            ActualizaTabelaSubsidioFamiliar(AnoCivil, LogUtilizadorIP)
            ActualizaTabelaBonificacoesDeficiencia(IDEscola, AnoCivil, LogUtilizadorIP)

            ' The new year row is saved with both active flags False, so creating a year never
            ' changes which year DaAnoCivilActivo or DaAnoLectivoActivo returns.
            Dim nLectivos As New VencimentosAnosCivi(0)
            nLectivos.Ano = AnoCivil
            nLectivos.Activo = False
            ' In VB, & binds more loosely than +, so AnoCivil + 1 is added first. For 2025 this
            ' gives "2025/2026".
            nLectivos.AnoLectivo = AnoCivil & "/" & AnoCivil + 1
            nLectivos.AnoLectivoActivo = False
            nLectivos.Save(LogUtilizadorIP)

            ' Years before today's year stop here. For example, if today is in 2025, creating 2024
            ' skips the corrections and creating 2025 or 2026 runs them.
            If AnoCivil < DateTime.Today.Year Then Return


            ' There is one branch per year. Years outside 2016–2026 get no corrections, and
            ' 2023–2026 run only when EscolaContinente is True.
            If AnoCivil = 2016 Then
                ''' checklist 2016
                ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2016, 1, 2934.54, 145.69, 36.42, LogUtilizadorIP)
                ' The band limits are chained: each lower limit is 0.01 above the previous band's
                ' upper limit (2934.54 → 2934.55), and band 4 runs up to 999999.99.
                ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2016, 2934.55, 5869.08, 119.66, 29.92, LogUtilizadorIP)
                ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2016, 5869.09, 8803.62, 94.14, 27.07, LogUtilizadorIP)
                ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2016, 8803.63, 999999.99, 0, 0, LogUtilizadorIP)
                ActualizacoesFuncoes.RectificaFamiliaMonoparentalTabelasGeraisVencimentos(2016, 35)
            ElseIf AnoCivil = 2017 Then
                ''' checklist 2017
                CheckAtualizacoesNovoAnoCivil_2017(LogUtilizadorIP)
            ElseIf AnoCivil = 2018 Then
                ' From 2018 on, the user text gets the "N.A.-" prefix and Mid cuts it to 50
                ' characters. A 60-character value keeps "N.A.-" plus its first 45 characters. The
                ' 2016 and 2017 branches pass the user text unchanged.
                CheckAtualizacoesNovoAnoCivil_2018(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2019 Then
                CheckAtualizacoesNovoAnoCivil_2019(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2020 Then
                CheckAtualizacoesNovoAnoCivil_2020(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2021 Then
                CheckAtualizacoesNovoAnoCivil_2021(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2022 Then
                CheckAtualizacoesNovoAnoCivil_2022(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2023 AndAlso EscolaContinente Then
                CheckAtualizacoesNovoAnoCivil_2023(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2024 AndAlso EscolaContinente Then
                CheckAtualizacoesNovoAnoCivil_2024(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2025 AndAlso EscolaContinente Then
                CheckAtualizacoesNovoAnoCivil_2025(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            ElseIf AnoCivil = 2026 AndAlso EscolaContinente Then
                CheckAtualizacoesNovoAnoCivil_2026(Mid("N.A.-" & LogUtilizadorIP, 1, 50))
            End If

        End Sub

        ''' <summary>
        ''' Sets SubsidioRefeicao on the 2017 general-data row, but only if that row exists. It then
        ''' rewrites the four 2017 subsidy bands and some of their single columns.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2017(UtilizadorLOG As String)
            Dim dsTD As DataSet = DB.Select(TabelaDadosGeraisVencimento.Columns.Pk_TabelaDadosGeraisVencimento) _
                            .From(TabelaDadosGeraisVencimento.Schema) _
                            .Where(TabelaDadosGeraisVencimento.AnoCivilColumn).IsEqualTo(2017) _
                        .ExecuteDataSet()
            ' Try falls back to 0 when the column is missing or empty, so 0 means no 2017 row was
            ' found.
            Dim PkTabDadosGeraisVencimento As Integer = 0
            If dsTD.Tables(0).Rows.Count > 0 Then
                PkTabDadosGeraisVencimento = dsTD.Tables(0).Rows(0).Try("Pk_TabelaDadosGeraisVencimento", 0)
            End If

            ' VB treats a nonzero Integer as True here, so a key of 0 skips the update.
            If PkTabDadosGeraisVencimento Then
                Dim ValoresGerais2017 As New TabelaDadosGeraisVencimento(PkTabDadosGeraisVencimento)
                ' IsNew guards against the key no longer matching a row between the query and the
                ' load.
                If Not ValoresGerais2017.IsNew Then
                    ValoresGerais2017.SubsidioRefeicao = 4.52
                    ValoresGerais2017.Save(UtilizadorLOG)
                End If

            End If

            ' This overload takes the band, year, lower and upper limits, two amounts and the
            ' user. The bands follow the same 0.01-step chaining as in 2016.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2017, 1, 2949.24, 145.69, 36.42, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2017, 2949.25, 5898.48, 119.66, 29.92, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2017, 5898.49, 8847.72, 94.14, 27.07, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2017, 8847.73, 999999.99, 0, 0, UtilizadorLOG)

            ' This overload names one column and sets only that value, leaving the band's other
            ' values as the line above wrote them.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2017, "Entre12e36Meses", 73.21, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2017, "Entre12e36Meses", 60.43, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2017, "Entre12e36Meses", 49.93, UtilizadorLOG)

            ' Band 4 gets the same value in both columns.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2017, "Ate12Meses", 18.91, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2017, "Entre12e36Meses", 18.91, UtilizadorLOG)
        End Sub


        ''' <summary>
        ''' Runs in four steps: band limits (now five bands), overtime coefficients named by column
        ''' text, band amounts with three values each, then the disability bonus rows by age range.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2018(UtilizadorLOG As String)
            ' The limits are written first, with band 1 starting at 0. The amount calls below then
            ' pass band 1's lower limit as 1.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2018, 0, 3002.3, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2018, 3002.31, 6004.6, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2018, 6004.61, 9006.9, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2018, 9006.91, 15011.5, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2018, 15011.51, 999999.99, UtilizadorLOG)

            ' Each call targets one coefficient column of the 2018 general tables, which is named
            ' by the string argument.
            ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2018, "Coef_D_1Diurno", 1.25, UtilizadorLOG)
            ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2018, "Coef_D_2Diurno", 1.5, UtilizadorLOG)
            ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2018, "Coef_ND_1Diurno", 1.25, UtilizadorLOG)
            ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2018, "Coef_ND_2Diurno", 1.375, UtilizadorLOG)

            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2018, 1, 3002.3, 148.32, 110.77, 37.08, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2018, 3002.31, 6004.6, 122.43, 91.43, 30.61, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2018, 6004.61, 9006.9, 96.32, 73.12, 27.71, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2018, 9006.91, 15011.5, 38.31, 38.31, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2018, 15011.51, 999999.99, 0, 0, 0, UtilizadorLOG)

            ' Each row is given as year, two age pairs, a label and an amount. The three ranges
            ' 0–13, 14–17 and 18–23 are contiguous.
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2018, 0, 13, 0, 13, "Até aos 14 anos", 62.37, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2018, 14, 17, 14, 17, "Dos 14 aos 18 anos", 90.84, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2018, 18, 23, 18, 23, "Dos 18 aos 24 anos", 121.6, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Both subsidy blocks below use the same five 2019 band limits and run in this order, the
        ''' second with different amounts. The bonus rows follow.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2019(UtilizadorLOG As String)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2019, 1, 2949.24, 148.32, 110.77, 37.08, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2019, 2949.25, 5898.48, 122.43, 91.43, 30.61, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2019, 5898.49, 8847.72, 96.32, 73.12, 27.71, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2019, 8847.73, 14746.2, 38.31, 38.31, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2019, 14746.3, 999999.99, 0, 0, 0, UtilizadorLOG)

            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2019, 1, 2949.24, 149.85, 49.95, 37.46, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2019, 2949.25, 5898.48, 123.69, 41.23, 30.93, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2019, 5898.49, 8847.72, 97.31, 32.44, 28, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2019, 8847.73, 14746.2, 58.39, 19.46, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2019, 14746.3, 999999.99, 0, 0, 0, UtilizadorLOG)

            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2019, 0, 13, 0, 13, "Até aos 14 anos", 63.01, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2019, 14, 17, 14, 17, "Dos 14 aos 18 anos", 91.78, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2019, 18, 23, 18, 23, "Dos 18 aos 24 anos", 122.85, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Uses the 2018-style limits for bands 1–4. The calls for bands 5 and 6 pass two amounts
        ''' instead of three.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2020(UtilizadorLOG As String)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2020, 1, 3002.3, 149.85, 49.95, 37.46, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2020, 3002.31, 6004.6, 123.69, 41.23, 30.93, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2020, 6004.61, 9006.9, 97.31, 32.44, 28, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2020, 9006.91, 15001.5, 58.39, 19.46, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2020, 15001.51, 999999.99, 0, 0, UtilizadorLOG)

            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("6", 2020, 25592, 99999999, 0, 0, UtilizadorLOG)

            ' Each tuple holds the date, the name and the value passed as the last numeric
            ' argument of CriaFeriado, which differs between holidays here.
            Dim _FeriadosACriar As New List(Of Tuple(Of DateTime, String, Integer))

            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 4, 10).Date, "Sexta Feira Santa", 0))
            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 4, 12).Date, "Páscoa", 0))
            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 6, 11).Date, "Corpo de Deus", 0))
            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 10, 5).Date, "Implantação da República", 1))
            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 11, 1).Date, "Dia de Todos os Santos", 1))
            _FeriadosACriar.Add(Tuple.Create(New DateTime(2020, 12, 1).Date, "Restauração da Independência", 1))

            ' Reads the 2020 holidays already stored so that only the missing ones are created.
            Dim sSql As String = "SELECT DataFeriado FROM TabFeriados WHERE (AnoCivil = 2020) "
            Dim _res As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSql, SQL.EmptyParam)

            ' If 2020 has no holidays at all, the method returns here. Then none of these holidays
            ' and no bonus row below are written.
            If _res.Rows.Count = 0 Then Return

            ' Removes every candidate whose date matches a stored one. An empty DataFeriado falls
            ' back to 1900-01-01, which matches no candidate.
            For Each _row As DataRow In _res.Rows
                Dim _Data As Date = _row.Try("DataFeriado", New DateTime(1900, 1, 1)).Date
                _FeriadosACriar.RemoveAll(Function(r) r.Item1.Date = _Data)
            Next

            ' Creates the remaining candidates with the same fixed middle arguments, varying only
            ' the date, the name and the last flag.
            For Each _TFeriado In _FeriadosACriar
                ActualizacoesFuncoes.CriaFeriado(2020, _TFeriado.Item1.Date, _TFeriado.Item2,
                                                 1, 1, 1, 0, _TFeriado.Item3,
                                                 UtilizadorLOG)
            Next
            ' Adds the open-ended age row 24–150 with amount 0. It runs only if the early return
            ' above was not taken.
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2020, 24, 150, 24, 150, "Mais do que 24 anos", 0, UtilizadorLOG)
        End Sub
        ''' <summary>
        ''' Sets the 2021 subsidy limits one column at a time, so band 5's upper limit and all the
        ''' amounts keep their existing values.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2021(UtilizadorLOG As String)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2021, "LimiteInferior", 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2021, "LimiteSuperior", 3050.32, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2021, "LimiteInferior", 3050.33, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2021, "LimiteSuperior", 6100.64, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2021, "LimiteInferior", 6100.65, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2021, "LimiteSuperior", 9150.96, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2021, "LimiteInferior", 9150.97, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2021, "LimiteSuperior", 15251.6, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2021, "LimiteInferior", 15251.61, UtilizadorLOG)

            ' Deletes every 2021 holiday whose FeriadoMunicipal is 0 or empty, keeping municipal
            ' ones, before the national list below is written again. A rerun clears the previous
            ' set first.
            Dim sSql As String = "DELETE FROM " & Tables.TabFeriado & " WHERE (" & TabFeriado.AnoCivilColumn.QualifiedName & " = 2021) AND " &
                "(ISNULL(" & TabFeriado.FeriadoMunicipalColumn.QualifiedName & ",0) = 0)"

            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSql, SQL.EmptyParam)

            ' Every 2021 holiday passes 1 as the last flag, unlike the mixed 0/1 values in 2020.
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 1, 1).Date, "Ano Novo",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 2, 16).Date, "Carnaval",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)

            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 4, 2).Date, "Sexta-Feira Santa",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 4, 4).Date, "Páscoa",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)

            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 4, 25).Date, "Dia da Liberdade",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 5, 1).Date, "Dia do Trabalhador",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 6, 3).Date, "Corpo de Deus",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 6, 10).Date, "Dia de Portugal",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 8, 15).Date, "Nossa Senhora da Assunção",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 10, 5).Date, "Implantação da República",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 11, 1).Date, "Dia de Todos os Santos",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 12, 1).Date, "Restauração da Independência",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 12, 8).Date, "Imaculada Conceição",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2021, New DateTime(2021, 12, 25).Date, "Natal",
                                             1, 1, 1, 0, 1,
                                             UtilizadorLOG)


            ' The inner join with Pessoal keeps only progression rows that have a matching person,
            ' and the filter keeps only rows still flagged AtivoParaVencimento.
            sSql = "SELECT " & PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName & " "
            sSql += "FROM " & Tables.PessoalProgressaoCarreira & " INNER JOIN "
            sSql += Tables.Pessoal & " ON " & PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            sSql += "WHERE (" & PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName & " <> 0)"

            Dim _res As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSql, SQL.EmptyParam)

            ' Runs one parameterised UPDATE per selected row. Each clears AtivoParaVencimento and
            ' stamps ModifiedOn and ModifiedBy. A row with no key falls back to 0 through Try.
            For Each _row As DataRow In _res.Rows
                sSql = "UPDATE " & Tables.PessoalProgressaoCarreira & " SET " &
                    PessoalProgressaoCarreira.Columns.AtivoParaVencimento & " = 0, ModifiedON = GETDATE(), ModifiedBy = @UtilizadorLOG " &
                    "WHERE (" &
                    PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " = @PkProgressaoCarreira) "
                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("UtilizadorLOG", UtilizadorLOG),
                      SQL.Parameter("PkProgressaoCarreira", _row.Try("Pk_PessoalProgressaoCarreira", 0)))
            Next

        End Sub

    End Class

End Namespace
