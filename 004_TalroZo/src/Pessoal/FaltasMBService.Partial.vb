' Converts recorded staff absences into day counts for holiday and discount calculations, and
' reads, classifies and saves individual absence records. For teachers,
' GetTotaisTempos_ParaCalculoFerias queries summed and per-record lesson periods (tempos) over two
' September-to-August windows, and GetConversionTemposToDias_Docente_Ferias_V2 turns them into
' days. For non-teaching staff, hour and half-day totals are converted using a day length of 7 or
' 8 hours that depends on the year. GetTotalDiasTemposHorasMeiosDiasFaltas sorts records into
' days, tempos, hours and half-days. The remaining methods load and save records through the
' DALPESSOAL data classes; SaveClassificacaoRegistoFalta either creates a new grouped absence or
' updates an existing record and its web justification.
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports System.Data.SqlClient
Imports TalroZo.DALDTOsPESSOAL

Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]

Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace Pessoal
Partial Public Class FaltasService


#Region "Conversões"

#Region "Docentes"
    ''' <summary>
    ''' Conversão de Tempos em Dias (para o cálculo de férias)adaptados do original
    ''' </summary>
    ''' <param name="Ano">Ano Civil</param>
    ''' <returns>Número de dias de falta</returns>
    ''' <remarks>CFG.TemposDoHorarioCompl22Horas</remarks>
    Function GetConversionTemposToDias_Docente_Ferias_V2(ByVal Ano As Integer, ByVal FKPessoal As Integer, ByVal HorarioCompleto As Integer) As Integer
        ' Derives the day count in two parts. Periods up to the threshold (FaltasSemdesconto) are
        ' converted in blocks of one day's periods, and each period beyond the threshold, counted
        ' through the detail rows, adds one day. Returns 0 when there is no totals row or
        ' HorarioCompleto is 0.
        Dim TotalDiasDesconto As Integer = 0

        Dim TableS As Tuple(Of DataTable, DataTable) = GetTotaisTempos_ParaCalculoFerias(Ano, FKPessoal)
        Dim tblTotais As DataTable = TableS.Item1
        Dim tblTotaisNaoConsiderados As DataTable = TableS.Item2

        If tblTotais.Rows.Count = 0 Then Return TotalDiasDesconto
        If HorarioCompleto = 0 Then Return TotalDiasDesconto

        ' Periods in one working day. For 22 the value comes from configuration record 1 and stays
        ' 0 if unset. Otherwise the weekly schedule is split over 5 days, so 25 gives 5. The
        ' Double quotient is rounded to the nearest whole number on assignment, so 18 gives 4
        ' (from 3.6).
        Dim DivisaoHorario_CargaCompleta As Integer = 0

        If HorarioCompleto = 22 Then
            Dim CFG As New DALPESSOAL.Config(1)
            If CFG.TemposDoHorarioCompl22HorasHasValue Then DivisaoHorario_CargaCompleta = CFG.TemposDoHorarioCompl22Horas
        Else
            DivisaoHorario_CargaCompleta = (HorarioCompleto / 5)
        End If

        ' Threshold of periods converted in blocks. It is lowered to 16 only for schedules under
        ' 25 periods whose day is 4 periods long.
        Dim FaltasSemdesconto As Integer = 20
        If HorarioCompleto < 25 Then
            If DivisaoHorario_CargaCompleta = 4 Then
                FaltasSemdesconto = 16
            End If
        End If

        Dim TotalTempos As Integer = DataRows.Try(Of Integer)(tblTotais.Rows(0), "Total", 0)
        Dim TotalTemposConsiderados As Integer = 0

        ' Caps the counted periods at the threshold; the excess is handled by the detail loop
        ' below.
        If TotalTempos < FaltasSemdesconto Then
            TotalTemposConsiderados = TotalTempos
        Else
            TotalTemposConsiderados = FaltasSemdesconto
        End If

        Dim NumeroFaltasApartirDesconto As Integer = 0
        Dim NRdias_Valor As Integer = 0

        If TotalTemposConsiderados <= FaltasSemdesconto Then
            ' Subtracting one day's periods minus one before dividing, then rounding up, yields
            ' only complete days. With 5 periods a day and 12 periods, (12 - 4) / 5 = 1.6 rounds
            ' up to 2. Any total of 4 or fewer yields 0, because the quotient stays above -1.
            Dim TemposApartirDesconto As Integer = TotalTemposConsiderados - (DivisaoHorario_CargaCompleta - 1S)
            ' Skipped when the 22-period configuration is unset, which leaves this part at 0.
            If DivisaoHorario_CargaCompleta <> 0 Then
                NumeroFaltasApartirDesconto = CInt(Math.Ceiling(TemposApartirDesconto / DivisaoHorario_CargaCompleta))
            End If
        End If

        ' Periods above the threshold. The loop walks the detail rows one period at a time and
        ' counts each period once the threshold is passed. With threshold 20 and rows of 15 and 10
        ' periods, the running count reaches 25 and adds 5 days.
        Dim TemposNaoConsiderados As Integer = TotalTempos - TotalTemposConsiderados
        If TemposNaoConsiderados > 0 Then
            Dim TempoNRdias As Integer = 0

            For Each row As DataRow In tblTotaisNaoConsiderados.Rows
                Dim TempoRow As Integer = DataRows.Try(Of Integer)(row, "Total", 0)
                For j As Integer = 1 To TempoRow
                    TempoNRdias += 1
                    If TempoNRdias > FaltasSemdesconto Then
                        NRdias_Valor += 1
                    End If
                Next
            Next
        End If

        ' Whole days within the threshold plus one day per excess period. With 5 periods a day and
        ' detail rows of 15 and 10 (total 25): 20 capped gives (20 - 4) / 5 rounded up to 4, plus
        ' 5, for 9 days.
        Dim TotalDias As Integer
        TotalDias = NumeroFaltasApartirDesconto + NRdias_Valor

        Return TotalDias
    End Function

    ''' <summary>
    ''' Absence letters whose periods count in the current window; the totals and detail queries
    ''' below both use this list.
    ''' </summary>
    Public Function GetListaFaltasFerias_ParaCalculoFerias() As List(Of String)
        Return {"F51", "F55", "F56", "F94"}.ToList
    End Function

    ''' <summary>
    ''' Returns Item1 as a one-column totals table and Item2 as per-record detail. For Ano 2024 the
    ''' current window is 1 Sep 2023 to 31 Aug 2024, the prior window is 1 Sep 2022 to 31 Aug 2023,
    ''' and AnoAA is 2022.
    ''' </summary>
    Public Function GetTotaisTempos_ParaCalculoFerias(ByVal Ano As Integer, ByVal FKPessoal As Integer) As Tuple(Of DataTable, DataTable)
        Dim DataInicio As Date = New Date(Ano - 1, 9, 1).Date
        Dim DataFim As Date = New Date(Ano, 8, 31).Date
        Dim DataInicioAA As Date = New Date(Ano - 2, 9, 1).Date
        Dim DataFimAA As Date = New Date(Ano - 1, 8, 31).Date
        Dim AnoAA As Integer = Ano - 2

        Dim ListaFaltasFerias As List(Of String) = GetListaFaltasFerias_ParaCalculoFerias()
        ' Letter F52 is counted from the prior window instead of the current one.
        Dim ListaFaltasAnoAnterior As List(Of String) = {"F52"}.ToList

        ' A SUM without GROUP BY returns a single row in SQL Server, holding NULL when nothing
        ' matches. The IN list is built from fixed letters, while the employee and dates are
        ' parameters.
        Dim StrSQL As String = "SELECT SUM(ISNULL(FaltasFuncionarios.Tempo, 0)) AS Total "
        StrSQL += "From FaltasFuncionarios INNER JOIN "
        StrSQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        StrSQL += "WHERE (Faltas.Letra IN " & UtilService.BuildIN(ListaFaltasFerias) & ") AND (FaltasFuncionarios.ID_Funcionario = @FKPessoal) AND (FaltasFuncionarios.Data_Falta BETWEEN @D1 AND @D2) "
        Dim tblTotais As DataTable = SQL.Q(BdItem.Pessoal, StrSQL, SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("D1", Dates.ToSqlDate(DataInicio)), SQL.Parameter("D2", Dates.ToSqlDate(DataFim)))

        StrSQL = "SELECT SUM(ISNULL(FaltasFuncionarios.Tempo, 0)) AS Total "
        StrSQL += "From FaltasFuncionarios INNER JOIN "
        StrSQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        StrSQL += "WHERE (Faltas.Letra IN " & UtilService.BuildIN(ListaFaltasAnoAnterior) & ") AND (FaltasFuncionarios.ID_Funcionario = @FKPessoal) AND (FaltasFuncionarios.Data_Falta BETWEEN @D1 AND @D2) "
        Dim tblTotaisAA As DataTable = SQL.Q(BdItem.Pessoal, StrSQL, SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("D1", Dates.ToSqlDate(DataInicioAA)), SQL.Parameter("D2", Dates.ToSqlDate(DataFimAA)))

        ' Stays an empty table when prior-window records are found, so the service-time detail row
        ' further down is only added when the fallback query ran.
        Dim tblTempoServico As New DataTable
        Dim UsarTempoServico As Boolean = True

        ' Prior-window F52 periods from the absence records are added onto the first totals row.
        ' The column is made writable first, and Exit For limits the update to that one row. If
        ' there is no totals row, one is created holding the prior total alone.
        If tblTotaisAA.Rows.Count > 0 Then
            Dim TotalAA As Integer = DataRows.Try(tblTotaisAA.Rows(0), "Total", 0)
            If TotalAA > 0 Then
                UsarTempoServico = False
                tblTotais.Columns("Total").ReadOnly = False
                If tblTotais.Rows.Count = 0 Then
                    tblTotais.Rows.Add(TotalAA)
                Else
                    For Each row As DataRow In tblTotais.Rows
                        row("Total") = DataRows.Try(row, "Total", 0) + TotalAA
                        Exit For
                    Next
                End If
            End If
        End If

        ' Fallback when no prior-window F52 periods were recorded: reads the F52 periods
        ' registered in the service-time records for year AnoAA and adds them to the totals the
        ' same way.
        If UsarTempoServico Then
            StrSQL = "SELECT SUM(ISNULL(PessoalTempoServicoFaltas.Tempos, 0)) AS Total "
            StrSQL += "From PessoalTempoServicoFaltas INNER JOIN "
            StrSQL += "PessoalTempoServico ON PessoalTempoServicoFaltas.FK_PessoalTempoServico = PessoalTempoServico.PK_PessoalTempoServico INNER JOIN "
            StrSQL += "Faltas ON PessoalTempoServicoFaltas.FK_Falta = Faltas.PK_Falta "
            StrSQL += "WHERE (Faltas.Letra IN " & UtilService.BuildIN(ListaFaltasAnoAnterior) & ") AND (PessoalTempoServico.FK_Pessoal = @FKPessoal) AND (PessoalTempoServico.Ano = @AnoAA)"
            tblTempoServico = SQL.Q(BdItem.Pessoal, StrSQL, SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("AnoAA", AnoAA))

            If tblTempoServico.Rows.Count > 0 Then
                Dim TotalTempoServico As Integer = DataRows.Try(tblTempoServico.Rows(0), "Total", 0)
                If TotalTempoServico > 0 Then
                    tblTotais.Columns("Total").ReadOnly = False
                    If tblTotais.Rows.Count = 0 Then
                        tblTotais.Rows.Add(TotalTempoServico)
                    Else
                        For Each row As DataRow In tblTotais.Rows
                            row("Total") = DataRows.Try(row, "Total", 0) + TotalTempoServico
                            Exit For
                        Next
                    End If
                End If
            End If
        End If

        ' Detail rows, one per record with a positive Tempo: prior-window F52 records plus
        ' current-window records with the holiday letters. The caller walks these rows to count
        ' periods beyond its threshold.
        StrSQL = "SELECT FaltasFuncionarios.Tempo AS Total, FaltasFuncionarios.Data_Falta "
        StrSQL += "From FaltasFuncionarios INNER JOIN "
        StrSQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        StrSQL += "WHERE (Faltas.Letra IN " & UtilService.BuildIN(ListaFaltasAnoAnterior) & ") AND (FaltasFuncionarios.ID_Funcionario = @FKPessoal) AND (FaltasFuncionarios.Data_Falta BETWEEN @D1AA AND @D2AA) "
        StrSQL += "AND (ISNULL(FaltasFuncionarios.Tempo, 0) > 0) "
        ' UNION ALL keeps rows that have the same Tempo and Data_Falta, so each record appears
        ' in the detail.
        StrSQL += "UNION ALL "
        StrSQL += "SELECT FaltasFuncionarios.Tempo AS Total, FaltasFuncionarios.Data_Falta "
        StrSQL += "From FaltasFuncionarios INNER JOIN "
        StrSQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        StrSQL += "WHERE (Faltas.Letra IN " & UtilService.BuildIN(ListaFaltasFerias) & ") AND (FaltasFuncionarios.ID_Funcionario = @FKPessoal) AND (FaltasFuncionarios.Data_Falta BETWEEN @D1 AND @D2) "
        StrSQL += "AND (ISNULL(FaltasFuncionarios.Tempo, 0) > 0) "
        Dim tblDetalhe As DataTable = SQL.Q(BdItem.Pessoal, StrSQL, SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("D1", Dates.ToSqlDate(DataInicio)), SQL.Parameter("D2", Dates.ToSqlDate(DataFim)), SQL.Parameter("D1AA", Dates.ToSqlDate(DataInicioAA)), SQL.Parameter("D2AA", Dates.ToSqlDate(DataFimAA)))

        ' A service-time total is appended as a single synthetic detail row dated 1 January of
        ' AnoAA, with values given in column order Total, Data_Falta.
        If tblTempoServico.Rows.Count > 0 Then
            Dim TotalTempoServicoDetalhe As Integer = DataRows.Try(tblTempoServico.Rows(0), "Total", 0)
            If TotalTempoServicoDetalhe > 0 Then tblDetalhe.Rows.Add(TotalTempoServicoDetalhe, New Date(AnoAA, 1, 1))
        End If

        Return Tuple.Create(tblTotais, tblDetalhe)
    End Function

#End Region

#Region "Não Docentes"

    ''' <summary>
    ''' Splits hours into whole days and remaining hours. From 2020 a day is 7 hours. At 7 or more,
    ''' days come from the rounded integer hours, and the remainder comes from Math.IEEERemainder;
    ''' that call rounds the quotient to the nearest whole number and can be negative, hence the
    ''' absolute value at the end. For example, 10 hours gives (1, 3). Below 7 but positive, the
    ''' second value is the hours still missing to reach 7, so 3 gives (0, 4).
    ''' </summary>
    Public Function GetConversionHorasToDias_NaoDocente_V2(ByVal TotalHoras As Double, ByVal AnoCivil As Integer) As Tuple(Of Integer, Double)
        Dim Dias As Integer = 0

        If AnoCivil >= 2020 Then
            Dim HorasRestantes As Double = 0
            If TotalHoras >= 7 Then
                Dim Horas As Integer = CInt(TotalHoras)
                ' Math.DivRem reads Horas as the dividend before writing the remainder back into
                ' the same variable.
                Dias += Math.DivRem(Horas, 7, Horas)
                HorasRestantes = Math.IEEERemainder(TotalHoras, 7)
            ElseIf TotalHoras > 0 Then
                HorasRestantes = UtilService.Arredonda(7 - TotalHoras, 1)
            End If
            Return Tuple.Create(Dias, If(HorasRestantes < 0, -1 * HorasRestantes, HorasRestantes))
        Else
            ' Before 2020 a day is 8 hours and the remainder is whole hours, so 19 gives (2, 3).
            ' Fewer than 8 hours are returned unchanged with 0 days.
            If TotalHoras >= 8 Then
                Dim Horas As Integer = CInt(TotalHoras)
                Dias += Math.DivRem(Horas, 8, Horas)
                Return Tuple.Create(Dias, CDbl(Horas))
            Else
                Return Tuple.Create(Dias, TotalHoras)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a day count rounded up, with the day length chosen by year: 7 hours from 2019 and
    ''' before 2013, 8 hours from 2013 to 2018. From 2023 the count uses division with remainder: 10
    ''' hours gives 1 day plus 1 for the 3-hour leftover, and 14 gives exactly 2. A positive amount
    ''' under 7 hours counts as a day through the missing-hours value, and zero or negative input
    ''' gives 0.
    ''' </summary>
    Public Function GetConversionHorasToDias_NaoDocente(ByVal TotalHoras As Double, ByVal AnoCivil As Integer) As Integer
        If AnoCivil >= 2023 Then
            Dim HorasRestantes As Double = 0
            Dim Dias As Integer = 0
            If TotalHoras >= 7 Then
                Dim Horas As Integer = CInt(TotalHoras)
                Dias += Math.DivRem(Horas, 7, Horas)
                HorasRestantes = TotalHoras - (Dias * 7)
            ElseIf TotalHoras > 0 Then
                HorasRestantes = UtilService.Arredonda(7 - TotalHoras, 1)
            End If
            If HorasRestantes > 0 Then Dias += 1
            Return Dias
        ElseIf AnoCivil >= 2019 Then
            Return CInt(Math.Ceiling(TotalHoras / 7))
        ElseIf AnoCivil >= 2013 Then
            Return CInt(Math.Ceiling(TotalHoras / 8))
        Else
            Return CInt(Math.Ceiling(TotalHoras / 7))
        End If
    End Function

    ''' <summary>
    ''' Two half-days make a day, rounded up. The division is floating point, so 3 half-days give
    ''' ceiling(1.5) = 2.
    ''' </summary>
    Public Function GetConversionMeiosDiasToDias_NaoDocente(ByVal TotalMeiosDias As Integer) As Integer
        Return CInt(Math.Ceiling(TotalMeiosDias / 2))
    End Function

    ''' <summary>
    ''' Pairs of half-days become days, and an odd leftover becomes hours: 3.5 from 2019, 4 before.
    ''' For example, 5 half-days in 2019 give (2, 3.5). Zero or negative input gives (0, 0).
    ''' </summary>
    Public Function GetConversionMeiosDias_ToDias_NaoDocente(ByVal TotalMeiosDias As Integer, ByVal Ano As Integer) As Tuple(Of Integer, Double)
        Dim Dias As Integer = 0
        Dim MeiosDiasRestantes As Integer = TotalMeiosDias
        Dim Horas As Double = 0

        If MeiosDiasRestantes >= 2 Then Dias += Math.DivRem(MeiosDiasRestantes, 2, MeiosDiasRestantes)
        If MeiosDiasRestantes = 1 Then
            If Ano >= 2019 Then
                Horas = 3.5
            Else
                Horas = 4
            End If
        End If

        Return Tuple.Create(Dias, Horas)
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Counts each matching record into exactly one bucket. For teachers, a positive Tempo adds its
    ''' periods and any other case counts as a whole day. For other staff, positive Horas adds
    ''' hours; otherwise a true MeioDia adds a half-day, and any other case adds a whole day.
    ''' </summary>
    Public Function GetTotalDiasTemposHorasMeiosDiasFaltas(PKPessoal As Integer, Docente As Boolean, DataInicio As String, DataTermo As String, ListaFaltas As List(Of Integer)) As DTOFaltaDiaTempoHorasMeioDia
        Dim U As New UtilService

        Dim SQL As String = ""
        Dim NumeroDias As Integer = 0
        Dim Tempos As Integer = 0
        Dim NumeroMeioDias As Integer = 0
        Dim Horas As Integer = 0

        SQL = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario, DALPESSOAL.FaltasFuncionario.Columns.Tempo, DALPESSOAL.FaltasFuncionario.Columns.Horas, DALPESSOAL.FaltasFuncionario.Columns.MeioDia).From(DALPESSOAL.FaltasFuncionario.Schema).BuildSqlStatement
        ' The dates arrive as strings and are parsed with SQL Server style 105 (dd-mm-yyyy). The
        ' absence type IDs are inlined as an IN list, while the other values are parameters.
        SQL += "WHERE (" & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataTermo,105)) AND (" & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " IN " & UtilService.BuildIN(Of Integer)(ListaFaltas, "") & ") "
        Dim TFaltas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("DataInicio", DataInicio), MilaLia.Core.SQL.Parameter("DataTermo", DataTermo), MilaLia.Core.SQL.Parameter("PKPessoal", PKPessoal))


        For Each row As DataRow In TFaltas.Rows
            If Docente = True Then
                If Not row("Tempo") Is DBNull.Value Then
                    If CInt(row("Tempo")) > 0 Then
                        Tempos = Tempos + DataRows.Try(row, "Tempo", 0)
                    Else
                        NumeroDias = NumeroDias + 1
                    End If
                Else
                    NumeroDias = NumeroDias + 1
                End If
            Else
                If Not row("Horas") Is DBNull.Value Then
                    If CInt(row("Horas")) > 0 Then
                        Horas = Horas + DataRows.Try(row, "Horas", 0)
                    ElseIf Not row("MeioDia") Is DBNull.Value Then
                        If CBool(row("MeioDia")) Then
                            NumeroMeioDias = NumeroMeioDias + 1
                        Else
                            NumeroDias = NumeroDias + 1
                        End If
                    Else
                        NumeroDias = NumeroDias + 1
                    End If
                ElseIf Not row("MeioDia") Is DBNull.Value Then
                    If CBool(row("MeioDia")) Then
                        NumeroMeioDias = NumeroMeioDias + 1
                    Else
                        NumeroDias = NumeroDias + 1
                    End If
                Else
                    NumeroDias = NumeroDias + 1
                End If
            End If
        Next


        Return New DTOFaltaDiaTempoHorasMeioDia(NumeroDias, Tempos, Horas, NumeroMeioDias)
    End Function

    ''' <summary>
    ''' Classification keys and descriptions, sorted by description.
    ''' </summary>
    Public Function GetDataTableClassificaoFaltas() As DataTable
        Dim Tabela As DataTable = DALPESSOAL.DB.Select(DALPESSOAL.D_ClassificacaoFaltum.Columns.Pk_ClassificacaoFalta, DALPESSOAL.D_ClassificacaoFaltum.Columns.Descricao).From(DALPESSOAL.D_ClassificacaoFaltum.Schema).OrderAsc(DALPESSOAL.D_ClassificacaoFaltum.Columns.Descricao).ExecuteDataSet.Tables(0)

        Return Tabela
    End Function

    ''' <summary>
    ''' Builds one absence DTO from the record, its absence type, and any web justification linked
    ''' by the record ID. Unset nullable fields fall back to 0, False or an empty string. Dates are
    ''' formatted as short dates in the current culture.
    ''' </summary>
    Public Function GetFaltaFuncionario(ByVal IDFaltaFuncionario As Integer) As DTOFaltasFuncionario
        Dim FF As New DALPESSOAL.FaltasFuncionario(IDFaltaFuncionario)
        Dim F As New DALPESSOAL.Falta(FF.Id_Falta)
        Dim JW As New DALPESSOAL.JustificacoesWeb(DALPESSOAL.JustificacoesWeb.Columns.Id_FaltaFuncionario, IDFaltaFuncionario)

        Dim Tempo As Integer = 0
        Dim Justificada As Boolean = False
        Dim JustificacaoWeb As Boolean = False
        Dim FaltaSegDia As Boolean = False
        Dim Deferido As Boolean = False
        Dim DataDeferido As String = ""
        Dim DataInformServico As String = ""
        Dim MeioDia As Boolean = False
        Dim Horas As Integer = 0
        Dim FaltaComponenteLetiva As Boolean = False
        Dim IDConvencao As Integer = 0
        Dim TipoConvencao As String = ""
        Dim Convencao As String = ""
        Dim NConvencao As String = ""
        Dim CedulaMedico As String = ""
        Dim Motivo As String = ""
        Dim MesFalta As String = ""

        Dim CsaudeCodigo As String = ""
        Dim CsaudeDescricao As String = ""

        If FF.TempoHasValue = True Then Tempo = FF.Tempo
        If FF.JustificadaHasValue = True Then Justificada = FF.Justificada
        If FF.JustificacaoWebHasValue = True Then JustificacaoWeb = FF.JustificacaoWeb
        If FF.FaltaSegDiaHasValue = True Then FaltaSegDia = FF.FaltaSegDia
        If FF.DeferidoHasValue = True Then Deferido = FF.Deferido
        If FF.DataDeferidoHasValue = True Then DataDeferido = FF.DataDeferido.ToShortDateString
        If FF.DataInformServicosHasValue = True Then DataInformServico = FF.DataInformServicos.ToShortDateString
        If FF.MeioDiaHasValue = True Then MeioDia = FF.MeioDia
        If FF.HorasHasValue = True Then Horas = FF.Horas
        If FF.FaltaComponenteLetivaHasValue = True Then FaltaComponenteLetiva = FF.FaltaComponenteLetiva

        ' Month label from the linked Vencimento record: a negative key gives N/A, a positive key
        ' gives the month name, and 0 or no key leaves the label empty.
        If FF.Fk_VencimentoHasValue Then
            If FF.Fk_Vencimento < 0 Then
                MesFalta = "N/A"
            Else
                If FF.Fk_Vencimento > 0 Then
                    Dim US As New UtilService
                    Dim VCT As New DALPESSOAL.Vencimento(FF.Fk_Vencimento)
                    MesFalta = US.DaNomeMes(VCT.Mes, True)
                End If

            End If
        End If
        ' Convention fields are filled only when a justification exists and names a convention.
        ' The type and convention text also require that convention record to exist.
        If Not JW.IsNew Then
            If JW.ConvencaoHasValue Then
                Dim Conv As New DALPESSOAL.ConvencaoMedico(JW.Convencao)
                IDConvencao = JW.Convencao
                NConvencao = JW.NumConvencao
                CedulaMedico = JW.CedulaMedico
                Motivo = JW.Motivo
                If Not Conv.IsNew Then
                    TipoConvencao = CStr(Conv.Tipo)
                    Convencao = Conv.Convencao
                End If
            End If
            If Not JW.CentroSaudeCodigo Is DBNull.Value Then
                CsaudeCodigo = JW.CentroSaudeCodigo
            End If
            If Not JW.CentroSaudeDescricao Is DBNull.Value Then
                CsaudeDescricao = JW.CentroSaudeDescricao
            End If
        End If

        Dim UDTO As New DTOFaltasFuncionario(IDFaltaFuncionario, FF.Id_Falta, F.Letra, F.Descr, FF.Data_Falta.ToShortDateString, Tempo, Justificada, JustificacaoWeb, FaltaSegDia, Deferido, DataDeferido, FF.InformServicos, DataInformServico, False, MeioDia, Horas, IDConvencao, TipoConvencao, Convencao, NConvencao, CedulaMedico, Motivo, MesFalta, FaltaComponenteLetiva, CsaudeCodigo, CsaudeDescricao)


        Return UDTO
    End Function

    ''' <summary>
    ''' One DTO per discipline row of the communication, ordered by Turma_Disciplina. Columns are
    ''' read with defaults of 0 or an empty string.
    ''' </summary>
    Public Function GetComunicacaoFaltasDisciplina_PelaComunicacao(IdComunicacaoFalta As Integer) As List(Of DTOComunicacaoFaltaDisciplina)
        Dim ListaFD As New List(Of DTOComunicacaoFaltaDisciplina)

        Dim DS As DataSet = DALPESSOAL.DB.Select().From(DALPESSOAL.ComunicacaoFaltaDisciplina.Schema).Where(DALPESSOAL.ComunicacaoFaltaDisciplina.Columns.Fk_ComunicacaoFalta).IsEqualTo(IdComunicacaoFalta).OrderAsc(DALPESSOAL.ComunicacaoFaltaDisciplina.Columns.Turma_Disciplina).ExecuteDataSet

        For Each row As DataRow In DS.Tables(0).Rows
            ListaFD.Add(New DTOComunicacaoFaltaDisciplina(DataRows.Try(row, "PK_ComunicacaoFaltaDisciplina", 0), DataRows.Try(Of String)(row, "Turma_Ano", ""), DataRows.Try(Of String)(row, "Turma_Nome", ""), DataRows.Try(Of String)(row, "Turma_Disciplina", ""), DataRows.Try(Of String)(row, "HoraInicio", ""), DataRows.Try(Of String)(row, "HoraFim", ""), 0))
        Next

        Return ListaFD
    End Function

    ''' <summary>
    ''' Returns an empty list unless the absence record points to a communication with a positive
    ''' key.
    ''' </summary>
    Public Function GetComunicacaoFaltasDisciplina_PelaFalta(IdFaltaFuncionario As Integer) As List(Of DTOComunicacaoFaltaDisciplina)
        Dim ListaFD As New List(Of DTOComunicacaoFaltaDisciplina)

        Dim FF As New DALPESSOAL.FaltasFuncionario(IdFaltaFuncionario)
        If FF.Fk_ComunicacaoFaltaHasValue = True Then
            If FF.Fk_ComunicacaoFalta > 0 Then
                ListaFD = GetComunicacaoFaltasDisciplina_PelaComunicacao(FF.Fk_ComunicacaoFalta)
            End If
        End If

        Return ListaFD
    End Function


    ''' <summary>
    ''' Applies a classification in two independent steps. First it updates the communication if one
    ''' is given. Then it either creates a new absence record or updates the existing record and its
    ''' web justification.
    ''' </summary>
    Public Sub SaveClassificacaoRegistoFalta(ByVal FKPessoal As Integer, ByVal IDFaltaFuncionario As Integer, ByVal IDComunicacaoFalta As Integer, ByVal FKClassificacao As Integer, ByVal FKFalta As Integer, DataFalta As Date, ByVal Tempos As Integer, ByVal MotivoFalta As String, ByVal FKConvencao As Integer, ByVal NumeroConvencao As String, ByVal CedulaMedico As String, ByVal CSaudeCodigo As String, ByVal CSaudeDescricao As String, ByVal UtilizadorLOG As String, utilizadorConverteuPedidoEmFalta As String)

        If IDComunicacaoFalta <> 0 Then
            Dim CF As New DALPESSOAL.ComunicacaoFalta(IDComunicacaoFalta)
            CF.Fk_ClassificacaoFalta = FKClassificacao
            ' An existing authorization date is kept, so the communication is marked authorized
            ' ("A") with today's date only the first time.
            If CF.DataAutorizacaoHasValue = False Then
                CF.Autorizacao = "A"
                CF.DataAutorizacao = Date.Now.Date
            End If
            CF.Save(UtilizadorLOG)
        End If


        ' With no existing record, a new absence is written only when VerificaPodeGravarFaltaNoDia
        ' returns 1, and it gets a group number one past the last one in use.
        If IDFaltaFuncionario = 0 Then
            If VerificaPodeGravarFaltaNoDia(FKPessoal, DataFalta, True, Tempos, False, 0, False) = 1 Then
                'Precisa de gravar falta
                Dim maxGrupo As Integer = DaUltimoGrupoRegistoFalta()
                maxGrupo = maxGrupo + 1

                GravaFaltasNormal(0, FKPessoal, DataFalta.ToShortDateString, Tempos, FKFalta, False, FKConvencao, NumeroConvencao, CedulaMedico, False, 0, "", MotivoFalta, IDComunicacaoFalta, maxGrupo, False, CSaudeCodigo, CSaudeDescricao, UtilizadorLOG, True, utilizadorConverteuPedidoEmFalta)
            End If
        Else
            ' For an existing record, the absence type is changed and saved first, then the
            ' justification is looked up by the record ID.
            Dim FF As New DALPESSOAL.FaltasFuncionario(IDFaltaFuncionario)
            FF.Id_Falta = FKFalta
            FF.Save(UtilizadorLOG)

            Dim JW As New DALPESSOAL.JustificacoesWeb(DALPESSOAL.JustificacoesWeb.Columns.Id_FaltaFuncionario, IDFaltaFuncionario)
            ' A new justification gets its identifying fields, article 13, Diurno and the reason.
            ' An existing one keeps its reason, while the convention and health-centre fields
            ' below are overwritten in both cases.
            If JW.IsNew Then
                JW.Id_Falta = FKFalta
                JW.Id_FaltaFuncionario = IDFaltaFuncionario
                JW.Id_Funcionario = FKPessoal
                JW.Data_Falta = DataFalta
                JW.Data_Justificacao = DataFalta
                JW.Artigo = "13"
                JW.Diurno = True
                JW.Motivo = MotivoFalta
            End If

            JW.Convencao = FKConvencao
            JW.NumConvencao = NumeroConvencao
            JW.CedulaMedico = CedulaMedico
            JW.CentroSaudeCodigo = CSaudeCodigo
            JW.CentroSaudeDescricao = CSaudeDescricao
            JW.Save(UtilizadorLOG)
        End If

    End Sub

    ''' <summary>
    ''' Maps the classification type to an absence ID by letter: types 1, 2 and 5 map to F002, types
    ''' 4 and 6 map to F65, and any other type returns 0.
    ''' </summary>
    Public Function GetIDFaltaPelaClassificaoFalta(ByVal IDClassificacaoFalta As Integer) As Integer
        Dim C As New DALPESSOAL.D_ClassificacaoFaltum(IDClassificacaoFalta)

        Select Case C.Tipo
            Case 1, 2, 5
                Return DaIDFaltaPelaLetra("F002")
            Case 4, 6
                Return DaIDFaltaPelaLetra("F65")
        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Returns an empty string for ID 0 without querying, and also for an ID with no record.
    ''' Otherwise it returns the description prefixed with "Falta".
    ''' </summary>
    Public Function GetNomeClassificacaoFalta(IdClassificacaoFalta As Integer) As String
        If IdClassificacaoFalta = 0 Then Return ""
        Dim C As New DALPESSOAL.D_ClassificacaoFaltum(IdClassificacaoFalta)

        If Not C.IsNew Then
            Return "Falta " & C.Descricao
        Else
            Return ""
        End If

    End Function

End Class


End Namespace
