' Computes, reads and stores retroactive overtime adjustments for one person at one school. Each
' adjustment is keyed by the pay month being processed (vencimento year and month) and by the
' earlier month it corrects (retroactive year and month). GetValoresRetroHorasExtra builds the
' month range and reads Vencimento, absence, CGA and Seg Social rows for it. It prices each month
' at the current index and copies in the overtime hours and amounts already paid, then lays values
' stored in VencHorasExtraRetroativo over the result. CalculaRetroativosMensais turns DTO hours
' into money, GravaRetroativosHorasExtra persists the DTOs, and GetRetroativosHorasExtraGravados
' and AtualizaHorasPorDetalhe read or rebuild the stored rows. Lookups of stored rows fall back to
' the previous pay month when the current one has none, and year-month keys for SQL are joined
' without padding so they match CAST(Ano)+CAST(Mes).
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.PessoalOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.OrmLite

Namespace Pessoal
''' <summary>
''' Holds only Shared members and no fields, so each call opens its own connections and no state
''' carries over between calls. Data passes between the methods only through DTOHExtraRetroativoMes
''' lists and VencHorasExtraRetroativo rows.
''' </summary>
Public Class RetroativosHorasExtraService

    ''' <summary>
    ''' Returns the distinct years, ascending, in which Vencimento rows exist for the school and
    ''' person up to and including AnoVenc. The list is empty when there are none.
    ''' </summary>
    Public Shared Function GetAnosVencimentosProcessados(IDEscola As Integer, FKPessoal As Integer, AnoVenc As Integer) As List(Of Integer)

        Dim lista As New List(Of Integer)

        ' DISTINCT collapses the many Vencimento rows of one year into a single value, and the
        ' ORDER BY below makes the list ascending. The three inputs are bound as named parameters
        ' rather than concatenated into the text.
        Dim query As String = "SELECT DISTINCT " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " "
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " &
               "AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) " &
               "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " <= @AnoVenc) "
        query += "ORDER BY " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " "

        Dim T As DataTable = SQL.Q(BdItem.FichasPessoal,
                                   query,
                                   SQL.Parameter("IDEscola", IDEscola),
                                   SQL.Parameter("FKPessoal", FKPessoal),
                                   SQL.Parameter("AnoVenc", AnoVenc))

        lista = T.ColumnAsList("Ano")

        Return lista

    End Function

    ''' <summary>
    ''' Maps each month number that has Vencimento rows in the given year to its display name from
    ''' DaNomeMesVencimento. Keys are added in ascending month order.
    ''' </summary>
    Public Shared Function GetMesesVencimentosProcessadosDoAno(IDEscola As Integer, FKPessoal As Integer, Ano As Integer) As Dictionary(Of Integer, String)

        Dim dic As New Dictionary(Of Integer, String)

        ' DISTINCT matters for dic.Add below. Dictionary.Add throws on a duplicate key, and a
        ' month with several Vencimento rows would otherwise repeat.
        Dim query As String = "SELECT DISTINCT " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " "
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " &
               "AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        ' Month values above 12 are left out, so only months 1 to 12 can become keys.
        query += "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) " &
               "AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " <= 12) "
        query += "ORDER BY " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " "

        Dim T As DataTable = SQL.Q(BdItem.FichasPessoal,
                                   query,
                                   SQL.Parameter("IDEscola", IDEscola),
                                   SQL.Parameter("FKPessoal", FKPessoal),
                                   SQL.Parameter("Ano", Ano))

        For Each R As DataRow In T.Rows

            ' A Mes that cannot be read falls back to the default 0 and is still added as a key.
            Dim Mes = DataRows.Try(R, "Mes", 0)
            Dim NomeMes = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)

            dic.Add(Mes, NomeMes)

        Next

        Return dic

    End Function

    ''' <summary>
    ''' Finds the Indice of the most recent Vencimento row strictly before the given year and month,
    ''' or -1 when there is none. Example: for year Y and Mes 1 the filter keeps rows of any earlier
    ''' year and none of year Y. The descending sort then puts month 12 of Y−1, if present, first.
    ''' </summary>
    Public Shared Function GetIndiceDoMesAnterior(IDEscola As Integer, FKPessoal As Integer, Ano As Integer, Mes As Integer) As Integer

        Dim query As String = "SELECT TOP 1 " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & " "
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " &
               "AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        ' Earlier than (Ano, Mes) means a smaller year, or the same year with a smaller month. The
        ' month itself is excluded by the strict comparison.
        query += "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " < @Ano OR (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano AND " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " < @Mes)) "
        query += "ORDER BY " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " DESC, " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " DESC "

        Dim T As DataTable = SQL.Q(BdItem.FichasPessoal,
                                   query,
                                   SQL.Parameter("IDEscola", IDEscola),
                                   SQL.Parameter("FKPessoal", FKPessoal),
                                   SQL.Parameter("Ano", Ano),
                                   SQL.Parameter("Mes", Mes))

        ' An empty result gives -1, which lets the caller tell no earlier month apart from a
        ' stored Indice of 0. The read below defaults to -1 as well.
        If T.Rows.Count = 0 Then
            Return -1
        End If

        Return DataRows.Try(T.Rows(0), "Indice", -1)

    End Function

    ''' <summary>
    ''' Builds one DTOHExtraRetroativoMes per processed month, from MesInicio of AnoInicio to the
    ''' month before MesVencimento of AnoVencimento. Each DTO carries the base the current index
    ''' would pay that year, the amount actually received after absence and CGA or Seg Social
    ''' corrections, the overtime hours and amount already paid, and the index of the row before it.
    ''' Stored rows then override hours and index, and earlier retroactive totals are added. The
    ''' result is empty when the range holds no month or no Vencimento row matches.
    ''' </summary>
    Public Shared Function GetValoresRetroHorasExtra(IDEscola As Integer, FKPessoal As Integer, AnoInicio As Integer, MesInicio As Integer, AnoVencimento As Integer, MesVencimento As Integer, IndiceAtual As Integer, VencimentoBase As Double) As List(Of DALDTOs.DTOHExtraRetroativoMes)

        Dim Lmeses As New List(Of DALDTOs.DTOHExtraRetroativoMes)
        ' LAnosMeses collects the unpadded year+month keys of the range. Example: start at month
        ' 10 of year Y with pay month 3 of Y+2. That gives months 10–12 of Y, all twelve months of
        ' Y+1 and months 1–2 of Y+2, 17 keys in all.
        Dim LAnosMeses As New List(Of String)

        ' szUltimoMes is the last month taken from the start year. It is 12 when the range runs
        ' into later years, otherwise the month before the pay month.
        Dim szUltimoMes As Integer = 12
        ' Example for the same year: MesInicio 1 and MesVencimento 3 give months 1 and 2 only.
        ' When MesInicio is at or above MesVencimento the first loop adds nothing and the method
        ' returns an empty list.
        If AnoInicio = AnoVencimento Then szUltimoMes = MesVencimento - 1

        '======================================================
        '=== PARA O MES INICIAL ===
        '======================================================
        For M = MesInicio To szUltimoMes

            ' Keys are year and month concatenated without zero padding, so 2024 and 3 give
            ' "20243" and 2024 and 11 give "202411". This format must match CAST(Ano)+CAST(Mes) in
            ' the HAVING clause below. Padding only one side would make no month match.
            LAnosMeses.Add(AnoInicio & M)

        Next

        '======================================================
        '=== PARA OS ANOS INTERMEDIOS TODOS (do ano seguinte ao inicial e anteriores ao ano de vencimento ===
        '======================================================
        For A = AnoInicio + 1 To AnoVencimento - 1
            ' Every year strictly between the start and pay years adds all twelve months. The loop
            ' is empty when those years are equal or adjacent.
            For M = 1 To 12

                LAnosMeses.Add(A & M)

            Next
        Next

        '======================================================
        '=== PARA O ANO DE VENCIMENTO - OS MESES ANTERIORES MS ===
        '======================================================
        If AnoInicio < AnoVencimento Then

            ' Adds months 1 to MesVencimento − 1 of the pay year; the pay month itself never
            ' becomes a key. With MesVencimento 1 nothing is added. The Contains check keeps a key
            ' from being added twice.
            For M = 1 To MesVencimento - 1
                Dim ano_mes = AnoVencimento & M
                If LAnosMeses.Contains(ano_mes) = False Then LAnosMeses.Add(ano_mes)
            Next

        End If

        ' With no key the IN list would be empty, so the method returns before any query runs.
        If LAnosMeses.Count = 0 Then
            Return Lmeses
        End If

        '======================================================
        '=== FAZ A QUERY ===
        '======================================================
        Dim query As String = "SELECT " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & ", MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS FKVencimento, "
        ' Each row is one distinct combination of Ano, Mes, Indice and VencimentoBase, so a month
        ' whose Vencimento rows differ in index or base comes back more than once. MIN of the
        ' primary key picks one Vencimento per group as FKVencimento, and MAX supplies the
        ' schedule values HC and HS.
        query += "MAX(" & DALPESSOAL.Vencimento.HorarioCompletoColumn.QualifiedName & ") AS HC, MAX(" & DALPESSOAL.Vencimento.HorarioSemanalColumn.QualifiedName & ") AS HS "
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        query += "GROUP BY " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & " "
        ' The month filter sits in HAVING and tests grouped columns. The ORDER BY after it makes
        ' rows ascend by year and month, which the IndiceAnterior chain in the loop relies on.
        query += "HAVING (CAST(" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " AS varchar(10)) + CAST(" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " AS varchar(10))) IN " & GLOBAL_.UtilService.BuildIN(LAnosMeses) & " "
        query += "ORDER BY " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " "


        Dim TableEntemParaProcessar = SQL.Q(BdItem.FichasPessoal,
                                       query,
                                       SQL.Parameter("IDEscola", IDEscola),
                                       SQL.Parameter("FKPessoal", FKPessoal))

        ' These FKVencimento ids drive every later query.
        Dim LFKVenc As List(Of Integer) = TableEntemParaProcessar.ColumnAsList("FKVencimento")

        ' An empty id list returns early, because every IN list built from it below would
        ' otherwise be empty.
        If LFKVenc.Count = 0 Then
            Return Lmeses
        End If

        '======================================================
        '=== VAMOS BUSCAR OS COEFICIENTES ===
        '======================================================
        query = "SELECT " & DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & ", "
        ' For each Vencimento, reads the sixteen hour columns with NULL turned into 0. ValorPago
        ' below adds up the sixteen value columns and rounds to two decimals in SQL. The loop
        ' reads the aliases by name, so renaming one here means renaming it there too.
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1DColumn.QualifiedName & ", 0) AS Horas1D, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2DColumn.QualifiedName & ", 0) AS Horas2D, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1NColumn.QualifiedName & ", 0) AS Horas1N, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2NColumn.QualifiedName & ", 0) AS Horas2N, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1D_LColumn.QualifiedName & ", 0) AS Horas1D_L, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2D_LColumn.QualifiedName & ", 0) AS Horas2D_L, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1N_LColumn.QualifiedName & ", 0) AS Horas1N_L, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2N_LColumn.QualifiedName & ", 0) AS Horas2N_L, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1DRColumn.QualifiedName & ", 0) AS Horas1DR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2DRColumn.QualifiedName & ", 0) AS Horas2DR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1NRColumn.QualifiedName & ", 0) AS Horas1NR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2NRColumn.QualifiedName & ", 0) AS Horas2NR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1D_LrColumn.QualifiedName & ", 0) AS Horas1D_LR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2D_LrColumn.QualifiedName & ", 0) AS Horas2D_LR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas1N_LrColumn.QualifiedName & ", 0) AS Horas1N_LR, "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Horas2N_LrColumn.QualifiedName & ", 0) AS Horas2N_LR, "
        query += "ROUND(ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NRColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LrColumn.QualifiedName & ", 0), 2) AS ValorPago "
        query += "FROM " & DALPESSOAL.Tables.VencimentosHorasExtraordinaria & " "
        ' The ids are integers from the grouped query and are put into the text through BuildIN
        ' rather than bound, which is why the query passes SQL.EmptyParam.
        query += "WHERE " & DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKVenc, "") & " "

        Dim TableComCoeficientes = SQL.Q(BdItem.FichasPessoal,
                                         query,
                                         SQL.EmptyParam)

        '======================================================
        '=== Vamos buscar as faltas - porque estes dias descontados levam o mesmo coeficiente do respectivo estabelecimento ===
        '======================================================
        Dim TableFaltas As New DataTable

        ' Joins VencimentosBase to its VencimentosBaseTipoFalta rows, keeping Tipo 3 rows that
        ' have non-zero Dias or Tempos. The loop reads only the first row it finds for each
        ' Vencimento.
        query = "SELECT " & DALPESSOAL.VencimentosBase.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosBaseTipoFalta.DiasColumn.QualifiedName & ", " & DALPESSOAL.VencimentosBaseTipoFalta.TemposColumn.QualifiedName & ", " & DALPESSOAL.VencimentosBaseTipoFalta.ValorColumn.QualifiedName & ", " & DALPESSOAL.VencimentosBaseTipoFalta.ValorAlteracoesColumn.QualifiedName & " "
        query += "FROM " & DALPESSOAL.Tables.VencimentosBase & " INNER JOIN " & DALPESSOAL.Tables.VencimentosBaseTipoFalta & " ON " & DALPESSOAL.VencimentosBase.Pk_VencimentoBaseColumn.QualifiedName & " = " & DALPESSOAL.VencimentosBaseTipoFalta.Fk_VencimentoBaseColumn.QualifiedName & " "
        query += "WHERE (" & DALPESSOAL.VencimentosBase.Fk_VencimentoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKVenc, "") & ") AND (" & DALPESSOAL.VencimentosBaseTipoFalta.TipoColumn.QualifiedName & " = @Tipo) AND ((" & DALPESSOAL.VencimentosBaseTipoFalta.DiasColumn.QualifiedName & " <> 0) OR (" & DALPESSOAL.VencimentosBaseTipoFalta.TemposColumn.QualifiedName & " <> 0)) "

        TableFaltas = SQL.Q(BdItem.FichasPessoal,
                            query,
                            SQL.Parameter("Tipo", 3))

        '======================================================
        '=== VAMOS BUSCAR OS DADOS DA SEG SOCIAL ===
        '======================================================
        Dim TableFaltasPagas As New DataTable

        ' Reads CGA discount rows for these Vencimentos whose situation code is '01' and whose
        ' CodigoMovimento is 0, 6, 7 or 9. Remuneracao comes back under the alias Vencimento.
        query = "SELECT " & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.NumeroDiasColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " AS Vencimento, "
        ' The effect date is split into AnoCGA and MesCGA so the loop can match CGA rows to the
        ' retroactive month by number.
        query += "YEAR(" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") AS AnoCGA, MONTH(" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") AS MesCGA, " & DALPESSOAL.VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " "
        query += "FROM " & DALPESSOAL.Tables.VencimentosDescontosCGA & " INNER JOIN " & DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & " = " & DALPESSOAL.CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn.QualifiedName & " "
        query += "WHERE (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '01') AND (" & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKVenc, "") & ") "
        query += "AND (" & DALPESSOAL.VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " IN (0, 6, 7, 9)) "

        TableFaltasPagas = SQL.Q(BdItem.FichasPessoal,
                                 query,
                                 SQL.EmptyParam)

        '======================================================
        '=== FALTAS PAGAS ===
        '======================================================
        Dim TableCartoes As New DataTable
        Dim TableRestituicoes As New DataTable

        ' Reads Seg Social rows with TipoRemuneracao 'P' and non-zero days, together with their
        ' day sign and reference month. The loop uses them only when the CGA step leaves no
        ' difference.
        query = "SELECT " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.NumeroDiasColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.SinalDiasColumn.QualifiedName & ", "
        query += DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & " AS Vencimento "
        query += "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
        query += "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'P') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.NumeroDiasColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKVenc, "") & ") "

        TableCartoes = SQL.Q(BdItem.FichasPessoal,
                         query,
                         SQL.EmptyParam)

        '======================================================
        '=== REGULARIZAO DE SUBSIDIO DE DOENA ===
        '======================================================
        query = "SELECT " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & " AS Vencimento "
        query += "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
        ' Reads Seg Social rows with TipoRemuneracao '6' for these Vencimentos. The loop matches
        ' them by AnoMesReferencia alone and adds their value to the amount received.
        query += "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = '6') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKVenc, "") & ") "

        TableRestituicoes = SQL.Q(BdItem.FichasPessoal,
                                  query,
                                  SQL.EmptyParam)

        '======================================================
        '=== Preenchimento das Celulas ===
        '======================================================
        Dim Servico As New VencimentosServiceNew2

        Dim LinhasParaProcessar As DataTable = TableEntemParaProcessar
        ' IndiceAnterior starts from the index of the last Vencimento before the first processed
        ' month. When there is no such row (-1), it takes that first month's own index. After each
        ' DTO it moves on to that row's index, so each DTO holds the index of the row before it.
        Dim IndiceAnterior As Integer = 0
        If LinhasParaProcessar.Rows.Count > 0 Then

            ' The first row is the earliest month because of the query's ORDER BY.
            Dim ano = DataRows.Try(LinhasParaProcessar.Rows(0), "Ano", 0)
            Dim mes = DataRows.Try(LinhasParaProcessar.Rows(0), "Mes", 0)
            Dim idTmp = GetIndiceDoMesAnterior(IDEscola, FKPessoal, ano, mes)
            If idTmp >= 0 Then
                IndiceAnterior = idTmp
            Else
                IndiceAnterior = DataRows.Try(LinhasParaProcessar.Rows(0), "Indice", 0)
            End If

        End If

        '======================================================
        '=== PERCORRE CADA MS PARA PARA FAZER OS CLCULOS ===
        '======================================================
        For Each LinhaAProcessar As DataRow In LinhasParaProcessar.Rows

            ' Each grouped row is one retroactive month, or one index/base variant of it, and
            ' yields exactly one DTO.
            Dim Ano = DataRows.Try(LinhaAProcessar, "Ano", 0)
            Dim Mes = DataRows.Try(LinhaAProcessar, "Mes", 0)
            Dim HorarioCompleto = DataRows.Try(LinhaAProcessar, "HC", 0.0)
            Dim HorarioSemanal = DataRows.Try(LinhaAProcessar, "HS", 0.0)
            Dim FKVencimento As Integer = DataRows.Try(LinhaAProcessar, "FKVencimento", 0)

            ' The base always comes from the IndiceAtual parameter and the VencimentoBase argument
            ' for the row's year, never from the row's own Indice. Every month is therefore priced
            ' at the current index.
            Dim TempVencimentoBase_Sujeito_CGA = Servico.GetVencBaseDoIndiceDoAno_Docente(Ano, IndiceAtual, VencimentoBase)

            ' Como no mapa tb usbamos a proporcionalidade da horrio a aplicar o mesmo procedimento no caso dos retroativos
            If HorarioCompleto > HorarioSemanal AndAlso HorarioSemanal > 0 Then
                ' A part-time schedule scales the base by HS/HC. Example: base 1500, HC 22 and HS
                ' 11 give 1500 × 11 / 22 = 750. With HS at 0, or HS at or above HC, the base stays
                ' whole.
                TempVencimentoBase_Sujeito_CGA = GLOBAL_.UtilService.Arredonda(TempVencimentoBase_Sujeito_CGA * HorarioSemanal / HorarioCompleto, 2)
            End If

            ' VencimentoRecebido starts as the month's stored VencimentoBase, with 30 days needed
            ' to close the month. The CGA and Seg Social paths below replace both values.
            Dim VencimentoRecebido = DataRows.Try(LinhaAProcessar, "VencimentoBase", 0.0)
            Dim DiasNecessariosParaFechar_30 As Double = 30
            Dim DiasCGA As Double = 0
            Dim TemposCGA As Double = 0
            Dim VencimentoDiasCGA As Double = 0
            ' VencimentoMesComCGA is the difference between due and received on the CGA path.
            ' While it stays 0, the Seg Social path below runs.
            Dim VencimentoMesComCGA As Double = 0

            '===========================================
            '=== Vamos buscar as ausncias ao servio ===
            '===========================================
            Dim SelFaltas = TableFaltas.Select("FK_Vencimento = " & FKVencimento)
            If (SelFaltas Is Nothing = False) AndAlso (SelFaltas.Length > 0) Then

                ' DiasCGA takes Dias from the first matching absence row. TemposCGA takes that
                ' row's Valor plus ValorAlteracoes. Both stay 0 when no absence row exists.
                DiasCGA = DataRows.Try(SelFaltas(0), "Dias", 0.0)
                TemposCGA = DataRows.Try(SelFaltas(0), "Valor", 0.0) + DataRows.Try(SelFaltas(0), "ValorAlteracoes", 0.0)

            End If

            '=====================================================================================================================
            '=== Vamos buscar as faltas, as Reposies e as Restituies por in Tempore no caso dos meses que j esto Epurados ===
            '=====================================================================================================================
            Dim SelCartoes = TableFaltasPagas.Select("FK_Vencimento = " & FKVencimento)
            ' A CGA row for this Vencimento switches to the CGA path. Days and received amount
            ' restart at 0 and are rebuilt from the CGA rows.
            If (SelCartoes Is Nothing = False) AndAlso (SelCartoes.Length > 0) Then

                DiasNecessariosParaFechar_30 = 0
                VencimentoRecebido = 0

                ' This second filter matches AnoCGA and MesCGA over the whole CGA table, not only
                ' this Vencimento. Every CGA row whose effect month equals this retroactive month
                ' therefore counts.
                Dim SelCGA = TableFaltasPagas.Select("AnoCGA = " & Ano & " AND MesCGA = " & Mes)
                For I = 0 To SelCGA.Length - 1

                    ' CodigoMovimento 9 subtracts its days and any other code adds them. The row's
                    ' value is added to the received amount in both cases. Example: one code 0 row
                    ' with 30 days and 1300 gives 30 days and 1300 received.
                    If DataRows.Try(SelCGA(I), "CodigoMovimento", 0) = 9 Then
                        DiasNecessariosParaFechar_30 -= DataRows.Try(SelCGA(I), "NumeroDias", 0.0)
                    Else
                        DiasNecessariosParaFechar_30 += DataRows.Try(SelCGA(I), "NumeroDias", 0.0)
                    End If

                    VencimentoRecebido += DataRows.Try(SelCGA(I), "Vencimento", 0.0)

                Next

                ' Tempos are deducted only when non-zero, and only for months at or after the year
                ' and month written in the condition. After this, the due amount is (days −
                ' DiasCGA) × base / 30. Example: 30 days, DiasCGA 2 and base 1500 give 1400. With
                ' 1300 received the difference is 100. Had it been 0, the Seg Social path would
                ' run as well.
                If TemposCGA <> 0 Then
                    Dim DescontaTempos As Boolean = Ano > 2023 OrElse (Ano = 2023 AndAlso Mes >= 9)
                    If DescontaTempos Then VencimentoRecebido = GLOBAL_.UtilService.Arredonda(VencimentoRecebido - TemposCGA, 2)
                End If

                '= VENCIMENTO_BASE_A_CONSIDERAR * VENCIMENTO_DIAS_FALTA / 30
                VencimentoDiasCGA = GLOBAL_.UtilService.Arredonda((DiasNecessariosParaFechar_30 - DiasCGA) * TempVencimentoBase_Sujeito_CGA / 30.0, 2)
                '= VENCIMENTO_DIAS_FALTA - VENCIMENTO_BASE_A_CONSIDERAR * VENCIMENTO_DIAS_PAGOS_FALTA / 30
                VencimentoMesComCGA = GLOBAL_.UtilService.Arredonda(VencimentoDiasCGA - VencimentoRecebido, 2)

            End If

            '===========================================
            '=== Faz a query para verificar subdoenas ===
            '===========================================
            If VencimentoMesComCGA = 0 Then
                ' Runs whenever the CGA path left no difference, which includes every month
                ' without CGA rows. Only the 'P' rows of this Vencimento are examined. When there
                ' are none, the earlier values stand.
                Dim SelSubDoenca = TableCartoes.Select("FK_Vencimento = " & FKVencimento)
                If (SelSubDoenca Is Nothing = False) AndAlso (SelSubDoenca.Length > 0) Then

                    ' With rows present, days and received amount restart at 0 and are rebuilt
                    ' only from these rows, so the stored VencimentoBase no longer counts.
                    DiasNecessariosParaFechar_30 = 0
                    VencimentoRecebido = 0
                    ' Builds the previous month as yyyyMM with zero padding, the format compared
                    ' with AnoMesReferencia. Example: Mes 1 of year Y gives Y−1 followed by "12".
                    ' Mes 5 gives Y followed by "04". Unlike the SQL keys above, this one is
                    ' padded.
                    Dim SZidAnoMesCGa = If(Mes = 1, Ano - 1 & "12", Ano & If(Mes - 1 < 10, "0", "") & Mes - 1)

                    ' Repeats the SelSubDoenca selection to iterate over it.
                    Dim Select001 = TableCartoes.Select("FK_Vencimento = " & FKVencimento)
                    For I = 0 To Select001.Length - 1
                        Dim SinalDias = DataRows.Try(Of String)(Select001(I), "SinalDias", "")
                        ' A row signed '-' subtracts its days and value only when it refers to the
                        ' month just before this one. Other negative rows are skipped.
                        If "-" = SinalDias Then

                            Dim AnoMesRef As String = DataRows.Try(Of String)(Select001(I), "AnoMesReferencia", "")
                            If SZidAnoMesCGa = AnoMesRef Then
                                Dim DiasReferencia As Double = DataRows.Try(Of Double)(Select001(I), "NumeroDias", 0.0)
                                Dim VencimentoComCGA As Double = DataRows.Try(Of Double)(Select001(I), "Vencimento", 0.0)

                                DiasNecessariosParaFechar_30 -= DiasReferencia
                                VencimentoRecebido -= VencimentoComCGA
                            End If
                        Else

                            ' Vamos ver se  da mesma LectiveYear
                            Dim ZidAnoMesRef As String = DataRows.Try(Of String)(Select001(I), "AnoMesReferencia", "")
                            ' Rows not signed '-' are split into the reference year (first four
                            ' characters) and month (last two). They add days and value only when
                            ' that reference is in the same year and at or after this retroactive
                            ' month. References in any other year are ignored.
                            Dim AnoRef As Integer = CInt(Left(ZidAnoMesRef, 4))
                            Dim MesRefRef As Integer = CInt(Right(ZidAnoMesRef, 2))
                            If AnoRef = Ano Then

                                ' 1. Se estiver no mesmo Ano e for posterior ou igual
                                If MesRefRef >= Mes Then

                                    Dim DiasReferencia As Double = DataRows.Try(Of Double)(Select001(I), "NumeroDias", 0.0)
                                    Dim VencimentoComCGA As Double = DataRows.Try(Of Double)(Select001(I), "Vencimento", 0.0)

                                    DiasNecessariosParaFechar_30 += DiasReferencia
                                    VencimentoRecebido += VencimentoComCGA

                                End If
                            Else
                                ' 2. Se estiver num ano n-1 j no est dentro do perodo retroativo que conta para o clculo
                            End If
                        End If
                    Next

                    '====================================
                    '=== VAMOS BUSCAR AS RESTITUIES ===
                    '====================================
                    Dim ZidMesAno As String = If(Mes < 10, "0", "")
                    ' Builds the current month as padded yyyyMM, e.g. month 5 of year Y gives Y
                    ' followed by "05". It is matched against AnoMesReferencia of the '6' rows.
                    Dim ZidAnoMes As String = Ano & ZidMesAno & Mes

                    ' This filter tests AnoMesReferencia only, so a matching row of any selected
                    ' Vencimento is added.
                    Dim SelRestituicoes = TableRestituicoes.Select("AnoMesReferencia = '" & ZidAnoMes & "'")
                    For I = 0 To SelRestituicoes.Length - 1
                        Dim VencimentoComCGA As Double = DataRows.Try(Of Double)(SelRestituicoes(I), "Vencimento", 0.0)

                        VencimentoRecebido += VencimentoComCGA
                    Next

                    ' On this path Tempos are subtracted whenever TemposCGA is non-zero, without
                    ' the year and month condition used on the CGA path.
                    If TemposCGA <> 0 Then
                        VencimentoRecebido = GLOBAL_.UtilService.Arredonda(VencimentoRecebido - TemposCGA, 2)
                    End If

                    ' The due amount is recomputed only when the day count is positive; otherwise
                    ' VencimentoDiasCGA keeps its earlier value. VencimentoMesComCGA is not
                    ' recalculated on this path.
                    If DiasNecessariosParaFechar_30 > 0 Then
                        '= VENCIMENTO_BASE_A_CONSIDERAR * VENCIMENTO_DIAS_FALTA / 30
                        VencimentoDiasCGA = GLOBAL_.UtilService.Arredonda((DiasNecessariosParaFechar_30 - DiasCGA) * TempVencimentoBase_Sujeito_CGA / 30.0, 2)
                    End If

                End If
            End If

            '=====================================
            '=== ENCONTRAR O Coeficiente do Ano ===
            '=====================================
            Dim SelHoras As DataRow() = TableComCoeficientes.Select(DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.ColumnName & " = " & FKVencimento)

            Dim retroativo As New DALDTOs.DTOHExtraRetroativoMes()

            ' The DTO records both the pay month it belongs to and the retroactive month it
            ' describes. GravaRetroativosHorasExtra takes the pay month from its own arguments
            ' when saving.
            retroativo._AnoVencimento = AnoVencimento
            retroativo._MesVencimento = MesVencimento
            retroativo._AnoRetroativo = Ano
            retroativo._MesRetroativo = Mes
            retroativo._NomeMesRetroativo = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)

            retroativo._IndiceAnterior = IndiceAnterior
            ' _ValorRecebido is the stored VencimentoBase unless the CGA or Seg Social path
            ' rebuilt it.
            retroativo._ValorRecebido = VencimentoRecebido
            ' Uses the day-adjusted amount when it is positive, otherwise the full proportional
            ' base. Example: 1400 from 28 days wins over 1500, while 0 falls back to 1500.
            retroativo._VencAtual = If(VencimentoDiasCGA > 0, VencimentoDiasCGA, TempVencimentoBase_Sujeito_CGA)

            ' _IndiceAtual is this row's own index, which a stored value may replace later.
            ' _IndiceAnterior, by contrast, came from the row before.
            retroativo._IndiceAtual = DataRows.Try(LinhaAProcessar, "Indice", 0)

            ' Without an overtime row for this Vencimento, every hour field and _ValorPago keep
            ' the DTO's defaults.
            If SelHoras IsNot Nothing AndAlso SelHoras.Length > 0 Then

                ' DTO fields ending in L take the columns with _L, and fields ending in NL take
                ' the plain columns. The R columns map the same way onto the fields ending in LR
                ' and NLR. These DTO names match the VencHorasExtraRetroativo field names used by
                ' the copy helpers below.
                retroativo._Horas1DL = DataRows.Try(SelHoras(0), "Horas1D_L", 0.0)
                retroativo._Horas1DNL = DataRows.Try(SelHoras(0), "Horas1D", 0.0)
                retroativo._Horas2DL = DataRows.Try(SelHoras(0), "Horas2D_L", 0.0)
                retroativo._Horas2DNL = DataRows.Try(SelHoras(0), "Horas2D", 0.0)
                retroativo._Horas1NL = DataRows.Try(SelHoras(0), "Horas1N_L", 0.0)
                retroativo._Horas1NNL = DataRows.Try(SelHoras(0), "Horas1N", 0.0)
                retroativo._Horas2NL = DataRows.Try(SelHoras(0), "Horas2N_L", 0.0)
                retroativo._Horas2NNL = DataRows.Try(SelHoras(0), "Horas2N", 0.0)

                retroativo._Horas1DLR = DataRows.Try(SelHoras(0), "Horas1D_LR", 0.0)
                retroativo._Horas1DNLR = DataRows.Try(SelHoras(0), "Horas1DR", 0.0)
                retroativo._Horas2DLR = DataRows.Try(SelHoras(0), "Horas2D_LR", 0.0)
                retroativo._Horas2DNLR = DataRows.Try(SelHoras(0), "Horas2DR", 0.0)
                retroativo._Horas1NLR = DataRows.Try(SelHoras(0), "Horas1N_LR", 0.0)
                retroativo._Horas1NNLR = DataRows.Try(SelHoras(0), "Horas1NR", 0.0)
                retroativo._Horas2NLR = DataRows.Try(SelHoras(0), "Horas2N_LR", 0.0)
                retroativo._Horas2NNLR = DataRows.Try(SelHoras(0), "Horas2NR", 0.0)

                ' ValorPago is the SQL sum of all sixteen value columns, rounded to two decimals.
                retroativo._ValorPago = DataRows.Try(SelHoras(0), "ValorPago", 0.0)

            End If

            ' The DTO is added before IndiceAnterior moves on, so it keeps the previous row's
            ' index.
            Lmeses.Add(retroativo)

            '======================================
            '=== PASSAMOS PARA ESTE DE SEGUIDA ===
            '======================================
            IndiceAnterior = DataRows.Try(LinhaAProcessar, "Indice", 0)

        Next

        '******************************************************************************************************************
        '===
        '=== Fazer o preenchimento dos dados relativos a meses j gravados nas Rows...
        '===
        '******************************************************************************************************************
        Dim temp As List(Of VencHorasExtraRetroativo)
        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()
            ' Stored rows for this exact pay month override the computed ones. Rows with a
            ' DeletedOn value are excluded by the DeletedOn = Nothing condition.
            temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoVencimento AndAlso x.MesVencimento = MesVencimento AndAlso x.DeletedOn = Nothing)
        End Using

        Dim jaFezFallback As Boolean = False
        If temp Is Nothing OrElse temp.Count = 0 Then
            ' Falls back to the previous pay month. Month 1 of year Y becomes month 12 of Y−1, and
            ' any other month steps back by one, so pay month 3 gives month 2 of the same year.
            Dim AnoFallback As Integer = If(MesVencimento > 1, AnoVencimento, AnoVencimento - 1)
            Dim MesFallback As Integer = If(MesVencimento > 1, MesVencimento - 1, 12)

            Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()
                temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoFallback AndAlso x.MesVencimento = MesFallback AndAlso x.DeletedOn = Nothing)
            End Using
            ' The flag is set whether or not the fallback finds rows. It only matters below when
            ' something matched.
            jaFezFallback = True
        End If

        ' Each computed month takes hours from the stored row with the same retroactive year and
        ' month. Stored months outside the computed range are ignored, and computed months with no
        ' stored row keep their fresh values.
        If temp IsNot Nothing AndAlso temp.Count > 0 Then
            For Each valgra As DALDTOs.DTOHExtraRetroativoMes In Lmeses
                Dim gravado = temp.FirstOrDefault(Function(x) x.Ano = valgra._AnoRetroativo AndAlso x.Mes = valgra._MesRetroativo)

                If gravado IsNot Nothing Then
                    ' Rows borrowed from the previous pay month get id 0.
                    ' GravaRetroativosHorasExtra then creates a new record for the current pay
                    ' month instead of loading and overwriting the earlier one.
                    valgra._PKVencHoraExtraRetroativo = If(jaFezFallback, 0, gravado.Id)

                    AplicaHorasNoDto(gravado, valgra)

                    ' A stored index replaces the row's index only when it is positive.
                    If gravado.IndiceAtual > 0 Then valgra._IndiceAtual = gravado.IndiceAtual
                End If
            Next
        End If

        ' Last step: for each retroactive month, adds up the retroactive values already saved
        ' under earlier pay months.
        PreencheValoresRetroativosAnteriores(Lmeses, FKPessoal, IDEscola, AnoVencimento, MesVencimento)

        Return Lmeses

    End Function

    ''' <summary>
    ''' Persists each DTO as a VencHorasExtraRetroativo of the given pay month. A positive
    ''' _PKVencHoraExtraRetroativo loads that record for update, while 0 or less starts a new one.
    ''' Keys always come from the arguments, so rows taken from a previous pay month are stored
    ''' under this one. Only hours, the four retroactive parts, ValorRetroativo and IndiceAtual are
    ''' written. _ValorPago, _ValorRecebido and _VencAtual are not stored.
    ''' </summary>
    Public Shared Sub GravaRetroativosHorasExtra(Ldto As List(Of DALDTOs.DTOHExtraRetroativoMes), FKPessoal As Integer, IDEscola As Integer, AnoVencAtual As Integer, MesVencAtual As Integer, LogUtilizadorIP As String)

        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()
            ' All DTOs share one connection, and each one is written by its own DB.Save call.
            For Each dto As DALDTOs.DTOHExtraRetroativoMes In Ldto

                Dim orm As New VencHorasExtraRetroativo
                If dto._PKVencHoraExtraRetroativo > 0 Then
                    orm = DB.GetById(Of VencHorasExtraRetroativo)(dto._PKVencHoraExtraRetroativo)
                End If

                orm.FK_Pessoal = FKPessoal
                orm.FK_Escola = IDEscola
                orm.AnoVencimento = AnoVencAtual
                orm.MesVencimento = MesVencAtual
                orm.Ano = dto._AnoRetroativo
                orm.Mes = dto._MesRetroativo

                AplicaHorasNaOrm(dto, orm)

                orm.RetroativoDiurnas = dto._RetroativoDiurnas
                orm.RetroativoNoturnas = dto._RetroativoNoturnas
                orm.RetroativoDiurnasAA = dto._RetroativoDiurnasAA
                orm.RetroativoNoturnasAA = dto._RetroativoNoturnasAA
                orm.ValorRetroativo = dto._ValorRetroativo

                orm.IndiceAtual = dto._IndiceAtual

                DB.Save(orm, LogUtilizadorIP)

                ' The saved Id goes back into the DTO, so saving the same list a second time
                ' updates these records instead of adding new ones.
                dto._PKVencHoraExtraRetroativo = orm.Id

            Next
        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds DTOs only from stored VencHorasExtraRetroativo rows for the pay month, without
    ''' recomputing the month range. If none exist and SemFallback is False, the previous pay
    ''' month's rows are used with their ids cleared to 0. The result is empty when SemFallback is
    ''' True and the pay month has no rows, or when both lookups come back empty.
    ''' </summary>
    Public Shared Function GetRetroativosHorasExtraGravados(FKPessoal As Integer, IDEscola As Integer, AnoVencAtual As Integer, MesVencAtual As Integer, VencAtual As Double, Optional SemFallback As Boolean = False) As List(Of DALDTOs.DTOHExtraRetroativoMes)
        Dim L As New List(Of DALDTOs.DTOHExtraRetroativoMes)

        '== NOVO: verificar primeiro presena de linhas gravadas para o ano e ms de vencimento ==
        Dim temp As List(Of VencHorasExtraRetroativo)
        Dim jaFezFallback As Boolean = False
        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()
            temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoVencAtual AndAlso x.MesVencimento = MesVencAtual AndAlso x.DeletedOn = Nothing)
        End Using

        '== NOVO: Se no existir tenta puxar do perodo anterior (antes do loop) ==
        If (temp Is Nothing OrElse temp.Count = 0) AndAlso SemFallback = False Then
            ' Same step back as in GetValoresRetroHorasExtra: month 1 goes to month 12 of the year
            ' before.
            Dim AnoFallback As Integer = If(MesVencAtual > 1, AnoVencAtual, AnoVencAtual - 1)
            Dim MesFallback As Integer = If(MesVencAtual > 1, MesVencAtual - 1, 12)

            Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()
                temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoFallback AndAlso x.MesVencimento = MesFallback AndAlso x.DeletedOn = Nothing)
            End Using
            jaFezFallback = True
        End If

        ' Also reached when SemFallback is True and the pay month has no rows.
        If temp Is Nothing OrElse temp.Count = 0 Then
            '== Tentou mas no encontrou nada no perodo anterior - retorna vazio ==
            Return L
        End If

        '******************************************************************************************************************
        '=== Fazer o preenchimento dos dados relativos a meses j gravados... ===
        '******************************************************************************************************************
        Dim Lanosmeses As New List(Of String)
        ' Unpadded year+month keys, matched against CAST(Ano)+CAST(Mes) in the WHERE clause. Two
        ' stored rows for one month only repeat a value in the IN list.
        For Each grav In temp
            Lanosmeses.Add(grav.Ano & grav.Mes)
        Next

        Dim query = "SELECT " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & ", "
        query += "ROUND(ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NRColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LrColumn.QualifiedName & ", 0), 2) AS ValorPago "
        ' The LEFT JOIN keeps months that have a Vencimento row but no overtime row; ISNULL turns
        ' their ValorPago into 0. A month with several Vencimento rows appears more than once.
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " LEFT JOIN "
        query += DALPESSOAL.Tables.VencimentosHorasExtraordinaria & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        query += "AND (CAST(" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " AS varchar(10)) + CAST(" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " AS varchar(10))) IN " & GLOBAL_.UtilService.BuildIN(Lanosmeses) & " "

        Dim dbCalc = SQL.Q(BdItem.FichasPessoal,
                           query,
                           SQL.Parameter("IDEscola", IDEscola),
                           SQL.Parameter("FKPessoal", FKPessoal))

        ' DTOs are built in ascending year and month order of the stored rows, whatever order the
        ' database returned them in.
        For Each grav In temp.OrderBy(Function(x) x.Ano).ThenBy(Function(x) x.Mes)
            Dim retroativo As New DALDTOs.DTOHExtraRetroativoMes

            ' Para o fallback, ID = 0 para forar novo registo; KEY = (anoVencimento, mesVencimento, anoRetro, mesRetro)
            retroativo._PKVencHoraExtraRetroativo = If(jaFezFallback, 0, grav.Id)
            retroativo._AnoVencimento = AnoVencAtual
            retroativo._MesVencimento = MesVencAtual
            retroativo._AnoRetroativo = grav.Ano
            retroativo._MesRetroativo = grav.Mes
            retroativo._NomeMesRetroativo = (New UtilVencimentosService).DaNomeMesVencimento(retroativo._MesRetroativo, False, False)
            ' Every DTO here gets the caller's VencAtual, not a per-month base.
            retroativo._VencAtual = VencAtual

            '= RECUPERAR VALORES CALCULADOS
            Dim rowCalc = dbCalc.Select("Ano = " & grav.Ano & " AND Mes = " & grav.Mes).FirstOrDefault
            ' Only the first Vencimento row of the month is read. _IndiceAnterior receives that
            ' month's own Indice and _ValorRecebido its VencimentoBase. Without a row, these stay
            ' at the DTO defaults.
            If rowCalc IsNot Nothing Then
                retroativo._IndiceAnterior = DataRows.Try(rowCalc, "Indice", 0)
                retroativo._ValorRecebido = DataRows.Try(rowCalc, "VencimentoBase", 0.0)
                retroativo._ValorPago = DataRows.Try(rowCalc, "ValorPago", 0.0)
            End If

            '= APLICAR HORAS DA BD NO DTO =
            AplicaHorasNoDto(grav, retroativo)

            ' The stored monetary parts and total are taken as saved; they are not recalculated
            ' here.
            retroativo._RetroativoDiurnas = grav.RetroativoDiurnas
            retroativo._RetroativoNoturnas = grav.RetroativoNoturnas
            retroativo._RetroativoDiurnasAA = grav.RetroativoDiurnasAA
            retroativo._RetroativoNoturnasAA = grav.RetroativoNoturnasAA
            retroativo._ValorRetroativo = grav.ValorRetroativo
            retroativo._IndiceAtual = grav.IndiceAtual
            ' _NumHoras is the plain sum of all sixteen hour fields. For example, 2 in Horas1DL
            ' and 3 in Horas2NNLR give 5.
            retroativo._NumHoras = retroativo._Horas1DL + retroativo._Horas1DNL + retroativo._Horas2DL + retroativo._Horas2DNL + retroativo._Horas1NL + retroativo._Horas1NNL + retroativo._Horas2NL + retroativo._Horas2NNL + retroativo._Horas1DLR + retroativo._Horas1DNLR + retroativo._Horas2DLR + retroativo._Horas2DNLR + retroativo._Horas1NLR + retroativo._Horas1NNLR + retroativo._Horas2NLR + retroativo._Horas2NNLR

            L.Add(retroativo)
        Next

        PreencheValoresRetroativosAnteriores(L, FKPessoal, IDEscola, AnoVencAtual, MesVencAtual)

        Return L
    End Function


    ''' <summary>
    ''' Remove os meses retroativos dos registos de horas extra que foram considerados para o clculo do vencimento neste ms de vencimento
    ''' </summary>
    Public Shared Sub ApagaRetroativosHorasExtra(FKPessoal As Integer, IDEscola As Integer, AnoVenc As Integer, MesVenc As Integer, Optional logIp As String = "Sistema")

        ' Collects the distinct retroactive (Ano, Mes) pairs of every VencHorasExtraRetroativo row
        ' of the pay month, with no DeletedOn filter, and then deletes those rows. The pairs go to
        ' ImportacaoHorasExtraService.ReverterPagamentoSeNaoReferenciado once the connection is
        ' closed.
        Dim Lmeses As New List(Of Tuple(Of Integer, Integer))
        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection()

            Dim temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoVenc AndAlso x.MesVencimento = MesVenc)
            For Each el In temp
                Dim mesano = Tuple.Create(el.Ano, el.Mes)
                ' Tuples compare by their items, so Contains drops repeats of the same year and
                ' month.
                If Not Lmeses.Contains(mesano) Then Lmeses.Add(mesano)
            Next

            ' The delete must follow the Select, because the pairs can no longer be read once the
            ' rows are gone.
            DB.Delete(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.AnoVencimento = AnoVenc AndAlso x.MesVencimento = MesVenc)

        End Using

        ImportacaoHorasExtraService.ReverterPagamentoSeNaoReferenciado(FKPessoal, Lmeses, logIp)
    End Sub

    ''' <summary>
    ''' Sets _ValorRetroativoAnteriores on each DTO to the sum of ValorRetroativo saved for the same
    ''' retroactive month under pay months strictly before this one. Nothing happens for a null or
    ''' empty list.
    ''' </summary>
    Private Shared Sub PreencheValoresRetroativosAnteriores(L As List(Of DALDTOs.DTOHExtraRetroativoMes), FKPessoal As Integer, IDEscola As Integer, AnoVencimento As Integer, MesVencimento As Integer)
        If L Is Nothing OrElse L.Count = 0 Then Return
        ' Packs year and month as yyyyMM so that integer comparison orders pay months across
        ' years; for example, year 2024 and month 3 give 202403.
        Dim anoMesVenc = AnoVencimento * 100 + MesVencimento

        Dim dbData As List(Of VencHorasExtraRetroativo)
        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection
            ' Loads every non-deleted row of the person and school once, then filters in memory
            ' for each DTO.
            dbData = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = FKPessoal AndAlso x.FK_Escola = IDEscola AndAlso x.DeletedOn = Nothing)
        End Using

        For Each dtoRetro In L
            ' Example: the pay month is 202403 and a retroactive month was saved with 50 under
            ' 202401 and 20 under 202402, giving 70. Rows under 202403 or later are not counted,
            ' and a month with no match sums to 0.
            dtoRetro._ValorRetroativoAnteriores = dbData.Where(Function(x) x.Ano = dtoRetro._AnoRetroativo AndAlso x.Mes = dtoRetro._MesRetroativo AndAlso (x.AnoVencimento * 100 + x.MesVencimento) < anoMesVenc).Sum(Function(x) x.ValorRetroativo)
        Next
    End Sub

    ''' <summary>
    ''' Returns the subset of the given (year, month) pairs whose Vencimento has overtime values
    ''' adding up to more than zero.
    ''' </summary>
    Public Shared Function GetMesesComHorasExtra(IDEscola As Integer, FKPessoal As Integer, LAnoMes As List(Of Tuple(Of Integer, Integer))) As List(Of Tuple(Of Integer, Integer))
        Dim L As New List(Of Tuple(Of Integer, Integer))

        ' A null or empty input returns an empty list without querying, since the IN list below
        ' cannot be empty.
        If LAnoMes Is Nothing OrElse LAnoMes.Count = 0 Then Return L

        Dim Lanosmeses As New List(Of String)
        For Each grav In LAnoMes
            ' Unpadded keys, as elsewhere in the file, to match the SQL CAST concatenation.
            Lanosmeses.Add(grav.Item1 & grav.Item2)
        Next

        '******************************************************************************************************************
        '=== Fazer a seleo dos meses que realmente tem horas extra ===
        '******************************************************************************************************************
        Dim query = "SELECT DISTINCT " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " "
        ' The INNER JOIN drops months without an overtime row, and DISTINCT collapses months with
        ' several Vencimento rows. There is no ORDER BY, so SQL guarantees no order in the result.
        query += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        query += DALPESSOAL.Tables.VencimentosHorasExtraordinaria & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & " "
        query += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        query += "AND (CAST(" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " AS varchar(10)) + CAST(" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " AS varchar(10))) IN " & GLOBAL_.UtilService.BuildIN(Lanosmeses) & " "
        query += "AND (ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1DRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2DRColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1NRColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2NRColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1D_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2D_LrColumn.QualifiedName & ", 0) + "
        query += "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor1N_LrColumn.QualifiedName & ", 0) + ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Valor2N_LrColumn.QualifiedName & ", 0)) > 0"

        Dim Tabela = SQL.Q(BdItem.FichasPessoal,
                           query,
                           SQL.Parameter("IDEscola", IDEscola),
                           SQL.Parameter("FKPessoal", FKPessoal))


        For Each Linha As DataRow In Tabela.Rows

            Dim tupl = Tuple.Create(DataRows.Try(Linha, "Ano", 0), DataRows.Try(Linha, "Mes", 0))

            L.Add(tupl)

        Next

        Return L
    End Function

    ''' <summary>
    ''' Atualiza somente horas por detalhe (Letivas/Noturnas/Extras) no retroativo, sem recalcular campos monetrios.
    ''' </summary>
    Public Shared Sub AtualizaHorasPorDetalhe(dtos As List(Of DALDTOs.DTOHoraExtraImportada), fkPessoal As Integer, idEscola As Integer, anoVenc As Integer, mesVenc As Integer, utilizadorIp As String)

        ' Groups imported overtime entries by calendar month and classifies them with
        ' AcumulaNaCelula. It prices them with the pay month's Vencimento schedule and
        ' coefficients when an hourly value can be found, then saves one row per month for the pay
        ' month. Nothing happens for a null or empty list.
        If dtos Is Nothing OrElse dtos.Count = 0 Then Exit Sub

        ' One working accumulator per month, keyed "year_month", e.g. "2024_3". It is never saved
        ' itself; its hours are copied into the stored row later.
        Dim horasPorMes As New Dictionary(Of String, VencHorasExtraRetroativo)

        For Each dto In dtos
            ' Entries without a date are skipped.
            If dto.Data Is Nothing Then Continue For

            Dim ano As Integer = dto.Data.Value.Year
            Dim mes As Integer = dto.Data.Value.Month
            Dim chave As String = ano.ToString & "_" & mes.ToString

            If Not horasPorMes.ContainsKey(chave) Then
                horasPorMes(chave) = New VencHorasExtraRetroativo With {
                    .FK_Pessoal = fkPessoal,
                    .FK_Escola = idEscola,
                    .AnoVencimento = anoVenc,
                    .MesVencimento = mesVenc,
                    .Ano = ano,
                    .Mes = mes
                }
            End If

            Dim orm = horasPorMes(chave)
            ' Entries from years before the pay year are flagged as previous-year. AcumulaNaCelula
            ' receives this flag and its opposite as two separate arguments.
            Dim isAnterior As Boolean = (ano < anoVenc)

            '= Classificar horas pela mesma lgica do RetrievePartes: Let/NL/AA, com 1-Semana
            Dim acum As New ContagemCelulaHorasExtra
            ImportacaoHorasExtraService.AcumulaNaCelula(acum, dto.Letiva, dto.Noturna, dto.PrimeiraHoraSemana, Not isAnterior, isAnterior)

            ' Counts add up across all entries of the month. Cell names map as H1D_L to Horas1DL,
            ' H1D to Horas1DNL, H1D_LR to Horas1DLR and H1D_AA to Horas1DNLR, and likewise for 2D,
            ' 1N and 2N.
            orm.Horas1DL += acum.H1D_L
            orm.Horas2DL += acum.H2D_L
            orm.Horas1NL += acum.H1N_L
            orm.Horas2NL += acum.H2N_L
            orm.Horas1DLR += acum.H1D_LR
            orm.Horas2DLR += acum.H2D_LR
            orm.Horas1NLR += acum.H1N_LR
            orm.Horas2NLR += acum.H2N_LR
            orm.Horas1DNL += acum.H1D
            orm.Horas2DNL += acum.H2D
            orm.Horas1NNL += acum.H1N
            orm.Horas2NNL += acum.H2N
            orm.Horas1DNLR += acum.H1D_AA
            orm.Horas2DNLR += acum.H2D_AA
            orm.Horas1NNLR += acum.H1N_AA
            orm.Horas2NNLR += acum.H2N_AA
        Next

        '= Buscar VencimentoBase (horrio + salrio) do ano de vencimento para estrangulamento
        Dim TEMPO_HORARIO_VENCIMENTO_BASE As Double = 0
        Dim TEMPO_COMPLETO_HORA_EXTRA As Double = 0
        Dim TEMPO_SEMANAL_HORA_EXTRA As Double = 0
        Dim COEF_1_D As Double = 0
        Dim COEF_2_D As Double = 0
        Dim COEF_1_N As Double = 0
        Dim COEF_2_N As Double = 0
        Dim COEF_1_DR As Double = 0
        Dim COEF_2_DR As Double = 0
        Dim COEF_1_NR As Double = 0
        Dim COEF_2_NR As Double = 0

        ' Reads the base (VencHorario) and schedule (HC and HS) from the pay month's Vencimento.
        ' ISNULL turns missing HC or HS into 0.
        Dim SZquery = "SELECT TOP 1 " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " AS FKVenc, " & DALPESSOAL.Vencimento.VencimentoHorarioColumn.QualifiedName & " AS VencHorario, ISNULL(" & DALPESSOAL.Vencimento.HorarioCompletoColumn.QualifiedName & ", 0) AS HC, ISNULL(" & DALPESSOAL.Vencimento.HorarioSemanalColumn.QualifiedName & ", 0) AS HS "
        SZquery += "FROM " & DALPESSOAL.Tables.Vencimento & " "
        SZquery += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) " &
                   "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes)"
        Dim Tabela_temp = SQL.Q(BdItem.FichasPessoal,
                                SZquery,
                                SQL.Parameter("IDEscola", idEscola),
                                SQL.Parameter("FKPessoal", fkPessoal),
                                SQL.Parameter("Ano", anoVenc),
                                SQL.Parameter("Mes", mesVenc))

        Dim FKVenc_temp = 0
        If Tabela_temp.Rows.Count > 0 Then
            FKVenc_temp = DataRows.Try(Tabela_temp.Rows(0), "FKVenc", 0)
            TEMPO_HORARIO_VENCIMENTO_BASE = DataRows.Try(Tabela_temp.Rows(0), "VencHorario", 0.0)
            TEMPO_COMPLETO_HORA_EXTRA = DataRows.Try(Tabela_temp.Rows(0), "HC", 0.0)
            TEMPO_SEMANAL_HORA_EXTRA = DataRows.Try(Tabela_temp.Rows(0), "HS", 0.0)
        Else
            ' Without a row for the pay month, the latest Vencimento before it is used. If there
            ' is none either, every value stays 0 and FKVenc_temp stays 0.
            SZquery = "SELECT TOP 1 " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " AS FKVenc, " & DALPESSOAL.Vencimento.VencimentoHorarioColumn.QualifiedName & " AS VencHorario, ISNULL(" & DALPESSOAL.Vencimento.HorarioCompletoColumn.QualifiedName & ", 0) AS HC, ISNULL(" & DALPESSOAL.Vencimento.HorarioSemanalColumn.QualifiedName & ", 0) AS HS "
            SZquery += "FROM " & DALPESSOAL.Tables.Vencimento & " "
            SZquery += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) " &
                       "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " < @Ano OR (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano AND " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " < @Mes)) " &
                       "ORDER BY " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " DESC, " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " DESC"
            Dim Tabela_temp2 = SQL.Q(BdItem.FichasPessoal,
                                     SZquery,
                                     SQL.Parameter("IDEscola", idEscola),
                                     SQL.Parameter("FKPessoal", fkPessoal),
                                     SQL.Parameter("Ano", anoVenc),
                                     SQL.Parameter("Mes", mesVenc))

            If Tabela_temp2.Rows.Count > 0 Then
                FKVenc_temp = DataRows.Try(Tabela_temp2.Rows(0), "FKVenc", 0)
                TEMPO_HORARIO_VENCIMENTO_BASE = DataRows.Try(Tabela_temp2.Rows(0), "VencHorario", 0.0)
                TEMPO_COMPLETO_HORA_EXTRA = DataRows.Try(Tabela_temp2.Rows(0), "HC", 0.0)
                TEMPO_SEMANAL_HORA_EXTRA = DataRows.Try(Tabela_temp2.Rows(0), "HS", 0.0)
            End If
        End If

        '=== Ir buscar os Coeficientes do Ano de Vencimento ===
        If FKVenc_temp > 0 Then
            ' Coefficients are read only when a Vencimento was found. Each stays 0 when NULL or
            ' when no overtime row exists.
            SZquery = "SELECT ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef1DColumn.QualifiedName & ", 0) AS Coef1D, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef2DColumn.QualifiedName & ", 0) AS Coef2D, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef1NColumn.QualifiedName & ", 0) AS Coef1N, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef2NColumn.QualifiedName & ", 0) AS Coef2N, " &
                         "ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef1DRColumn.QualifiedName & ", 0) AS Coef1DR, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef2DRColumn.QualifiedName & ", 0) AS Coef2DR, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef1NRColumn.QualifiedName & ", 0) AS Coef1NR, ISNULL(" & DALPESSOAL.VencimentosHorasExtraordinaria.Coef2NRColumn.QualifiedName & ", 0) AS Coef2NR " &
                         "FROM " & DALPESSOAL.Tables.VencimentosHorasExtraordinaria & " " &
                         "WHERE " & DALPESSOAL.VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & " = @FKVenc"
            Dim TabelaCoef = SQL.Q(BdItem.FichasPessoal, SZquery, SQL.Parameter("FKVenc", FKVenc_temp))

            If TabelaCoef.Rows.Count > 0 Then
                COEF_1_D = DataRows.Try(TabelaCoef.Rows(0), "Coef1D", 0.0)
                COEF_2_D = DataRows.Try(TabelaCoef.Rows(0), "Coef2D", 0.0)
                COEF_1_N = DataRows.Try(TabelaCoef.Rows(0), "Coef1N", 0.0)
                COEF_2_N = DataRows.Try(TabelaCoef.Rows(0), "Coef2N", 0.0)
                COEF_1_DR = DataRows.Try(TabelaCoef.Rows(0), "Coef1DR", 0.0)
                COEF_2_DR = DataRows.Try(TabelaCoef.Rows(0), "Coef2DR", 0.0)
                COEF_1_NR = DataRows.Try(TabelaCoef.Rows(0), "Coef1NR", 0.0)
                COEF_2_NR = DataRows.Try(TabelaCoef.Rows(0), "Coef2NR", 0.0)
            End If
        End If

        '= Fallback: coeficientes por defeito se no encontrados no vencimento
        If COEF_1_D = 0 AndAlso COEF_2_D = 0 AndAlso COEF_1_N = 0 AndAlso COEF_2_N = 0 Then
            ' Defaults apply only when all four current-year D and N coefficients are 0, and they
            ' then overwrite all eight, the R ones included. existeHorasLimpeza is True when any
            ' hour in the L or LR group is positive.
            Dim existeHorasLimpeza = horasPorMes.Values.Any(Function(r) (r.Horas1DL > 0 OrElse r.Horas2DL > 0 OrElse r.Horas1NL > 0 OrElse r.Horas2NL > 0 OrElse r.Horas1DLR > 0 OrElse r.Horas2DLR > 0 OrElse r.Horas1NLR > 0 OrElse r.Horas2NLR > 0))
            Dim utilServiceFallback = New UtilVencimentosService
            Dim CoefAno = utilServiceFallback.DaValoresCoeficientesHorasExtras(existeHorasLimpeza, anoVenc)
            Dim CoefAnoAnterior = utilServiceFallback.DaValoresCoeficientesHorasExtras(existeHorasLimpeza, anoVenc - 1)
            COEF_1_D = CoefAno.Coef1_D
            COEF_2_D = CoefAno.Coef2_D
            COEF_1_N = CoefAno.Coef1_N
            COEF_2_N = CoefAno.Coef2_N
            ' Each R coefficient takes the previous year's default, or this year's default when
            ' the previous one is 0.
            COEF_1_DR = If(CoefAnoAnterior.Coef1_D = 0, CoefAno.Coef1_D, CoefAnoAnterior.Coef1_D)
            COEF_2_DR = If(CoefAnoAnterior.Coef2_D = 0, CoefAno.Coef2_D, CoefAnoAnterior.Coef2_D)
            COEF_1_NR = If(CoefAnoAnterior.Coef1_N = 0, CoefAno.Coef1_N, CoefAnoAnterior.Coef1_N)
            COEF_2_NR = If(CoefAnoAnterior.Coef2_N = 0, CoefAno.Coef2_N, CoefAnoAnterior.Coef2_N)
        End If

        '=== Valor hora para cada classe de vencimento ===
        Dim Docente1Ciclo = (New PessoalServiceNew).CheckDocente_1Ciclo(0, fkPessoal)
        Dim UtilService = New UtilVencimentosNew
        Dim Servico = New VencimentosServiceNew2

        ' Reverses the part-time scaling. Example: base 750, HC 22 and HS 11 give 750 × 22 / 11 =
        ' 1500. GetVencBaseDoIndiceDoAno_Docente thus receives a full-time figure, and its result
        ' is scaled back by HS/HC below.
        Dim TEMPOS_HORARIO_VENCIMENTO_BASE_CGA_COM_PROP = If(TEMPO_COMPLETO_HORA_EXTRA > TEMPO_SEMANAL_HORA_EXTRA AndAlso TEMPO_SEMANAL_HORA_EXTRA > 0,
                                                             GLOBAL_.UtilService.Arredonda(TEMPO_HORARIO_VENCIMENTO_BASE * TEMPO_COMPLETO_HORA_EXTRA / TEMPO_SEMANAL_HORA_EXTRA, 2),
                                                             TEMPO_HORARIO_VENCIMENTO_BASE)

        ' Fallback hourly values derived from the schedule base. Both are 0 when no base was
        ' found, and then no amounts are recomputed.
        Dim VALOR_HORA_L = If(TEMPO_HORARIO_VENCIMENTO_BASE > 0, UtilService.GetValorHora_HorasExtras_Let(Docente1Ciclo, TEMPO_HORARIO_VENCIMENTO_BASE, anoVenc, TEMPO_COMPLETO_HORA_EXTRA), 0)
        Dim VALOR_HORA_NL = If(TEMPO_HORARIO_VENCIMENTO_BASE > 0, UtilService.GetValorHora_HorasExtras_NaoLet(TEMPO_SEMANAL_HORA_EXTRA, TEMPO_COMPLETO_HORA_EXTRA, TEMPO_HORARIO_VENCIMENTO_BASE), 0)

        '=== Dictionary Ano_Mes -> IndiceVencimento ===
        Dim dicIndices As New Dictionary(Of String, Integer)
        Dim L As New List(Of String)
        For Each grav In horasPorMes
            ' Unpadded year+month keys for the IN list, matching the SQL CAST concatenation.
            L.Add(grav.Value.Ano & grav.Value.Mes)
        Next
        If L.Count > 0 Then
            Dim SZsql = "SELECT " & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.MesColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & " FROM " & DALPESSOAL.Tables.Vencimento & " WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (CAST(" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " AS varchar(10)) + CAST(" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " AS varchar(10))) IN " & GLOBAL_.UtilService.BuildIN(L)
            Dim TableIndices = SQL.Q(BdItem.FichasPessoal, SZsql, SQL.Parameter("IDEscola", idEscola), SQL.Parameter("FKPessoal", fkPessoal))

            For Each lin As DataRow In TableIndices.Rows
                Dim ano = DataRows.Try(lin, "Ano", 0)
                Dim mes = DataRows.Try(lin, "Mes", 0)
                ' Indices are keyed "year_month", the same format as horasPorMes. For a month with
                ' several rows, the last one read wins.
                dicIndices(ano.ToString & "_" & mes.ToString) = DataRows.Try(lin, "Indice", 0)
            Next
        End If

        Using DB = PessoalDataConnection.DBFactory.OpenDbConnection
            For Each grav In horasPorMes

                ' Looks up the stored, non-deleted row for this exact pay month and retroactive
                ' month. A new row with the same keys is built when none exists.
                Dim temp = DB.Select(Of VencHorasExtraRetroativo)(Function(x) x.FK_Pessoal = grav.Value.FK_Pessoal AndAlso x.FK_Escola = grav.Value.FK_Escola AndAlso x.AnoVencimento = grav.Value.AnoVencimento AndAlso x.MesVencimento = grav.Value.MesVencimento AndAlso x.Ano = grav.Value.Ano AndAlso x.Mes = grav.Value.Mes AndAlso x.DeletedOn = Nothing)

                Dim orm As VencHorasExtraRetroativo = Nothing
                If temp IsNot Nothing AndAlso temp.Count > 0 Then
                    orm = temp(0)
                Else
                    orm = New VencHorasExtraRetroativo With {
                        .FK_Pessoal = grav.Value.FK_Pessoal,
                        .FK_Escola = grav.Value.FK_Escola,
                        .AnoVencimento = grav.Value.AnoVencimento,
                        .MesVencimento = grav.Value.MesVencimento,
                        .Ano = grav.Value.Ano,
                        .Mes = grav.Value.Mes
                    }
                End If

                ' Hours are replaced, not added: the stored row ends up with this call's totals
                ' for the month, overwriting what it held.
                CopiaHorasOrmParaOrm(grav.Value, orm)

                '= Encontrar indice para ancoragem
                Dim indexKey As String = grav.Value.Ano.ToString & "_" & grav.Value.Mes.ToString
                ' Only a positive index from Vencimento replaces the stored IndiceAtual.
                If dicIndices.ContainsKey(indexKey) AndAlso dicIndices(indexKey) > 0 Then orm.IndiceAtual = dicIndices(indexKey)

                '= Recalcular campos monetrios
                If VALOR_HORA_L > 0 OrElse VALOR_HORA_NL > 0 Then
                    Dim tempVencimentoBase_Sujeito_CGA As Double = 0
                    ' Index-based pricing applies only to months in the pay year that have a
                    ' positive index. All other months use the schedule-based hourly values from
                    ' above.
                    If orm.IndiceAtual > 0 AndAlso grav.Value.Ano = anoVenc Then
                        tempVencimentoBase_Sujeito_CGA = Servico.GetVencBaseDoIndiceDoAno_Docente(grav.Value.Ano, orm.IndiceAtual, TEMPOS_HORARIO_VENCIMENTO_BASE_CGA_COM_PROP)
                        If TEMPO_COMPLETO_HORA_EXTRA > TEMPO_SEMANAL_HORA_EXTRA AndAlso TEMPO_SEMANAL_HORA_EXTRA > 0 Then
                            tempVencimentoBase_Sujeito_CGA = GLOBAL_.UtilService.Arredonda(tempVencimentoBase_Sujeito_CGA * TEMPO_SEMANAL_HORA_EXTRA / TEMPO_COMPLETO_HORA_EXTRA, 2)
                        End If
                    End If
                    Dim VL = If(tempVencimentoBase_Sujeito_CGA > 0,
                                            UtilService.GetValorHora_HorasExtras_Let(Docente1Ciclo, tempVencimentoBase_Sujeito_CGA, anoVenc, TEMPO_COMPLETO_HORA_EXTRA), VALOR_HORA_L)

                    Dim VLN = If(tempVencimentoBase_Sujeito_CGA > 0,
                                             UtilService.GetValorHora_HorasExtras_NaoLet(TEMPO_SEMANAL_HORA_EXTRA, TEMPO_COMPLETO_HORA_EXTRA, tempVencimentoBase_Sujeito_CGA), VALOR_HORA_NL)
                    ' Amounts follow the CalculaMonetariosNaOrm formula, using this month's hourly
                    ' values.
                    CalculaMonetariosNaOrm(orm, VL, VLN, COEF_1_D, COEF_2_D, COEF_1_N, COEF_2_N, COEF_1_DR, COEF_2_DR, COEF_1_NR, COEF_2_NR)
                End If

                ' Rows are saved even when no hourly value was available, in which case they carry
                ' hours only.
                DB.Save(orm, utilizadorIp)
            Next
        End Using


    End Sub

    ''' <summary>
    ''' Aplica horas de uma ORM VencHorasExtraRetroativo a um DTOHExtraRetroativoMes
    ''' </summary>
    Private Shared Sub AplicaHorasNoDto(orm As VencHorasExtraRetroativo, dto As DALDTOs.DTOHExtraRetroativoMes)

        ' Copies the sixteen hour fields one by one, with the same names on both sides. Keys,
        ' amounts and index are left untouched.
        dto._Horas1DL = orm.Horas1DL
        dto._Horas1DNL = orm.Horas1DNL
        dto._Horas2DL = orm.Horas2DL
        dto._Horas2DNL = orm.Horas2DNL
        dto._Horas1NL = orm.Horas1NL
        dto._Horas1NNL = orm.Horas1NNL
        dto._Horas2NL = orm.Horas2NL
        dto._Horas2NNL = orm.Horas2NNL

        dto._Horas1DLR = orm.Horas1DLR
        dto._Horas1DNLR = orm.Horas1DNLR
        dto._Horas2DLR = orm.Horas2DLR
        dto._Horas2DNLR = orm.Horas2DNLR
        dto._Horas1NLR = orm.Horas1NLR
        dto._Horas1NNLR = orm.Horas1NNLR
        dto._Horas2NLR = orm.Horas2NLR
        dto._Horas2NNLR = orm.Horas2NNLR

    End Sub

    ''' <summary>
    ''' Copia apenas os campos de horas de um ORM para outro (para merge entre retroativos existentes e calculados)
    ''' </summary>
    Private Shared Sub CopiaHorasOrmParaOrm(origem As VencHorasExtraRetroativo, destino As VencHorasExtraRetroativo)
        ' Overwrites every hour field of destino, zeros included, so hours previously held there
        ' do not survive.
        destino.Horas1DL = origem.Horas1DL
        destino.Horas1DNL = origem.Horas1DNL
        destino.Horas2DL = origem.Horas2DL
        destino.Horas2DNL = origem.Horas2DNL
        destino.Horas1NL = origem.Horas1NL
        destino.Horas1NNL = origem.Horas1NNL
        destino.Horas2NL = origem.Horas2NL
        destino.Horas2NNL = origem.Horas2NNL
        destino.Horas1DLR = origem.Horas1DLR
        destino.Horas1DNLR = origem.Horas1DNLR
        destino.Horas2DLR = origem.Horas2DLR
        destino.Horas2DNLR = origem.Horas2DNLR
        destino.Horas1NLR = origem.Horas1NLR
        destino.Horas1NNLR = origem.Horas1NNLR
        destino.Horas2NLR = origem.Horas2NLR
        destino.Horas2NNLR = origem.Horas2NNLR
    End Sub

    ''' <summary>
    ''' Recalcula totais de retroativo a partir dos valores monetrios j calculados e horas
    ''' </summary>
    Private Shared Sub CalculaMonetariosNaOrm(orm As VencHorasExtraRetroativo, vhL As Double, vhNL As Double, coef1D As Double, coef2D As Double, coef1N As Double, coef2N As Double, coef1DR As Double, coef2DR As Double, coef1NR As Double, coef2NR As Double)
        ' Each part sums hourly value × coefficient × hours over four fields: L hours use vhL and
        ' NL hours use vhNL. Each part is rounded to two decimals. Example: vhL 10, vhNL 8, coef1D
        ' 1.25, Horas1DL 2, Horas1DNL 1 and the rest 0 give 10×1.25×2 + 8×1.25×1 = 35.
        orm.RetroativoDiurnas = GLOBAL_.UtilService.Arredonda(vhL * coef1D * orm.Horas1DL + vhNL * coef1D * orm.Horas1DNL + vhL * coef2D * orm.Horas2DL + vhNL * coef2D * orm.Horas2DNL, 2)
        orm.RetroativoNoturnas = GLOBAL_.UtilService.Arredonda(vhL * coef1N * orm.Horas1NL + vhNL * coef1N * orm.Horas1NNL + vhL * coef2N * orm.Horas2NL + vhNL * coef2N * orm.Horas2NNL, 2)
        orm.RetroativoDiurnasAA = GLOBAL_.UtilService.Arredonda(vhL * coef1DR * orm.Horas1DLR + vhNL * coef1DR * orm.Horas1DNLR + vhL * coef2DR * orm.Horas2DLR + vhNL * coef2DR * orm.Horas2DNLR, 2)
        orm.RetroativoNoturnasAA = GLOBAL_.UtilService.Arredonda(vhL * coef1NR * orm.Horas1NLR + vhNL * coef1NR * orm.Horas1NNLR + vhL * coef2NR * orm.Horas2NLR + vhNL * coef2NR * orm.Horas2NNLR, 2)
        ' The total adds the four parts after each has been rounded, then rounds again.
        orm.ValorRetroativo = GLOBAL_.UtilService.Arredonda(orm.RetroativoDiurnas + orm.RetroativoNoturnas + orm.RetroativoDiurnasAA + orm.RetroativoNoturnasAA, 2)
    End Sub

    ''' <summary>
    ''' Aplica horas de um DTOHExtraRetroativoMes a uma ORM VencHorasExtraRetroativo
    ''' </summary>
    Private Shared Sub AplicaHorasNaOrm(dto As DALDTOs.DTOHExtraRetroativoMes, orm As VencHorasExtraRetroativo)

        ' Reverse of AplicaHorasNoDto. The caller sets keys, amounts and index separately.
        orm.Horas1DL = dto._Horas1DL
        orm.Horas1DNL = dto._Horas1DNL
        orm.Horas2DL = dto._Horas2DL
        orm.Horas2DNL = dto._Horas2DNL
        orm.Horas1NL = dto._Horas1NL
        orm.Horas1NNL = dto._Horas1NNL
        orm.Horas2NL = dto._Horas2NL
        orm.Horas2NNL = dto._Horas2NNL

        orm.Horas1DLR = dto._Horas1DLR
        orm.Horas1DNLR = dto._Horas1DNLR
        orm.Horas2DLR = dto._Horas2DLR
        orm.Horas2DNLR = dto._Horas2DNLR
        orm.Horas1NLR = dto._Horas1NLR
        orm.Horas1NNLR = dto._Horas1NNLR
        orm.Horas2NLR = dto._Horas2NLR
        orm.Horas2NNLR = dto._Horas2NNLR

    End Sub

    ''' <summary>
    ''' Calcula os totais de retroativo
    ''' </summary>
    Public Shared Sub CalculaRetroativosMensais(Ldto As List(Of DALDTOs.DTOHExtraRetroativoMes), valorHoraL As Double, valorHoraNL As Double, coef1D As Double, coef2D As Double, coef1N As Double, coef2N As Double, coef1DR As Double, coef2DR As Double, coef1NR As Double, coef2NR As Double, horarioCompleto As Double, horarioSemanal As Double, vbCompleto As Double, docente1Ciclo As Boolean)

        ' Computes the four retroactive parts of each DTO in place and then calls CalculaTotais.
        ' It returns at once, leaving every DTO unchanged, when both passed hourly values are 0.
        If valorHoraL = 0 AndAlso valorHoraNL = 0 Then Exit Sub

        Dim servico = New VencimentosServiceNew2
        Dim utilServico As New UtilVencimentosNew

        For Each dto As DALDTOs.DTOHExtraRetroativoMes In Ldto

            '= CALCULAR VENCIMENTO BASE DO INDICE
            Dim vencBaseIndice As Double = 0
            ' Only months in the pay year with a positive index get an index-based base from
            ' vbCompleto. That base is scaled by horarioSemanal / horarioCompleto for part time.
            ' All other months keep vencBaseIndice at 0.
            If dto._IndiceAtual > 0 AndAlso dto._AnoRetroativo = dto._AnoVencimento Then

                vencBaseIndice = servico.GetVencBaseDoIndiceDoAno_Docente(dto._AnoRetroativo, dto._IndiceAtual, vbCompleto)

                ' Como no mapa tb usbamos a proporcionalidade da horrio a aplicar o mesmo procedimento no caso dos retroativos
                If horarioCompleto > horarioSemanal AndAlso horarioSemanal > 0 Then
                    vencBaseIndice = GLOBAL_.UtilService.Arredonda(vencBaseIndice * horarioSemanal / horarioCompleto, 2)
                End If

            End If
            ' _VencAtual is replaced only when an index-based base was found.
            If vencBaseIndice > 0 Then dto._VencAtual = vencBaseIndice

            '= Tratar dos abonos =
            Dim val_h_l As Double = If(vencBaseIndice > 0, utilServico.GetValorHora_HorasExtras_Let(docente1Ciclo, vencBaseIndice, dto._AnoVencimento, horarioCompleto), valorHoraL)
            ' Hourly values follow that base when present, otherwise the passed valorHoraL and
            ' valorHoraNL.
            Dim val_h_nl As Double = If(vencBaseIndice > 0, utilServico.GetValorHora_HorasExtras_NaoLet(horarioSemanal, horarioCompleto, vencBaseIndice), valorHoraNL)

            ' Same formula as CalculaMonetariosNaOrm, applied to the DTO's hour fields.
            dto._RetroativoDiurnas = GLOBAL_.UtilService.Arredonda(val_h_l * coef1D * dto._Horas1DL + val_h_nl * coef1D * dto._Horas1DNL + val_h_l * coef2D * dto._Horas2DL + val_h_nl * coef2D * dto._Horas2DNL, 2)
            dto._RetroativoNoturnas = GLOBAL_.UtilService.Arredonda(val_h_l * coef1N * dto._Horas1NL + val_h_nl * coef1N * dto._Horas1NNL + val_h_l * coef2N * dto._Horas2NL + val_h_nl * coef2N * dto._Horas2NNL, 2)
            dto._RetroativoDiurnasAA = GLOBAL_.UtilService.Arredonda(val_h_l * coef1DR * dto._Horas1DLR + val_h_nl * coef1DR * dto._Horas1DNLR + val_h_l * coef2DR * dto._Horas2DLR + val_h_nl * coef2DR * dto._Horas2DNLR, 2)
            dto._RetroativoNoturnasAA = GLOBAL_.UtilService.Arredonda(val_h_l * coef1NR * dto._Horas1NLR + val_h_nl * coef1NR * dto._Horas1NNLR + val_h_l * coef2NR * dto._Horas2NLR + val_h_nl * coef2NR * dto._Horas2NNLR, 2)

            ' CalculaTotais runs only after all four parts have been set.
            dto.CalculaTotais()

        Next

    End Sub

End Class
End Namespace
