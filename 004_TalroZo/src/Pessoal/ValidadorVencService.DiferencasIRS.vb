' Four private checks over one school's salary records for a given year and month, each returning
' the employees it flags as DTOValidadorDadosFunc items. Each method builds a SQL statement from
' the DAL table and column names, binds school, year and month as parameters, runs it through
' MilaLia.Core.SQL.Q on the Pessoal connection and maps the grouped rows. One check lists people
' with negative social security amounts. The other three compare a total of salary discount lines
' of one discount type with the sum of the matching detail table and list the people where the two
' differ. The methods share no state, so they can run in any order.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports System.Data.SqlClient

Namespace Pessoal
Partial Public Class ValidadorVencService

    ''' <summary>
    ''' Lists each person and funding source that has at least one negative social security amount
    ''' in the month. The SQL does all the filtering, so every returned row becomes one result item
    ''' and nothing is compared in code.
    ''' </summary>
    Private Function Check_RegistosSSNegativos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim Sol As New List(Of DTOValidadorDadosFunc)

        Dim Util As New Global_.UtilService

        ' MIN of the salary key gives each group one representative salary record to point the
        ' result at. FonteFinanciamento is left unqualified here and in the GROUP BY, so it must
        ' stay unambiguous across the three joined tables.
        Dim SQL As String = "SELECT MIN(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                            DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "

        SQL &= "FROM " & Tables.Vencimento & " INNER JOIN "
        ' The inner join keeps only salary records that have social security detail rows, so a
        ' salary without any such rows is never listed.
        SQL &= Tables.VencimentosDescontosSegSocial & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " INNER JOIN "
        SQL &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        SQL &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND "
        SQL &= "(" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND "
        SQL &= "(" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND "
        ' A row qualifies when either the allowance or the discount value is below zero. A row
        ' with both zero or positive is not listed, even if the other side is missing.
        SQL &= "((" & DALPESSOAL.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & " < 0) OR (" & DALPESSOAL.VencimentosDescontosSegSocial.ValorDescontoColumn.QualifiedName & " < 0)) "

        ' Grouping by person and funding source yields one row per pair. A person paid from two
        ' funding sources with negative amounts in both is listed twice, once for each source.
        SQL &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                            DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "

        ' School, year and month go in as parameters rather than being concatenated into the SQL
        ' text. Only DAL-provided identifiers are concatenated.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))

        For Each dr As DataRow In dt.Rows

            Dim pkVenc As Integer = 0
            Dim pkFuncionario As Integer = 0
            Dim numProc As Integer = 0
            Dim nome As String = ""
            Dim isDocente As Boolean = False
            Dim FF As String = ""

            ' The query aliases the key as PK_Vencimento. Reading it as Pk_Vencimento works
            ' because DataColumnCollection falls back to a case-insensitive name match when no
            ' exact match exists.
            If dr("Pk_Vencimento") IsNot DBNull.Value Then pkVenc = CInt(dr("Pk_Vencimento"))
            If dr("Pk_Pessoal") IsNot DBNull.Value Then pkFuncionario = CInt(dr("Pk_Pessoal"))
            If dr("Numproc") IsNot DBNull.Value Then numProc = CInt(dr("Numproc"))
            If dr("Nome") IsNot DBNull.Value Then nome = CStr(dr("Nome"))
            ' A null funding source leaves FF empty. Otherwise it reads "FF " followed by the
            ' source, so the result shows which of the person's groups was flagged.
            If dr("FonteFinanciamento") IsNot DBNull.Value Then FF = "FF " & CStr(dr("FonteFinanciamento"))

            If dr("Docente") IsNot DBNull.Value Then
                ' Only a Docente value of "S", after trimming spaces, marks the person as a
                ' teacher. Any other value or null leaves it False.
                If Trim(CStr(dr("Docente"))) = "S" Then isDocente = True
            End If

            Sol.Add(New DTOValidadorDadosFunc(pkVenc, pkFuncionario, numProc, nome, isDocente, 0, 0, 0, FF))

        Next

        Return Sol

    End Function


    ''' <summary>
    ''' Compares, per person and funding source, the total of type-4 discount lines with the total
    ''' from the CGA detail rows whose situation type is 'P', and lists the pairs where the two
    ''' rounded totals differ.
    ''' </summary>
    Private Function Check_DiferencasCGA(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim Sol As New List(Of DTOValidadorDadosFunc)

        Dim Util As New Global_.UtilService

        ' The join to the CGA detail table repeats each discount row once per detail row, so
        ' TotalDesconto is taken from a subquery over the discount lines of the same person and
        ' funding source, where each line is counted once.
        Dim SQL As String = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " &
                            DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
                            DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
                            "(SELECT ROUND(SUM(vd." & DALPESSOAL.VencimentosDesconto.Columns.Valor & "), 2) FROM " & Tables.VencimentosDesconto & " vd INNER JOIN " &
                            Tables.Vencimento & " v ON vd." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = v." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN " &
                            Tables.Desconto & " d ON vd." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = d." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " " &
                            "WHERE (v." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ") AND " &
                            "((v." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = " & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & ") OR (v." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " IS NULL AND " & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " IS NULL)) AND " &
                            "(v." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (v." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (v." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND " &
                            "(d." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 4) AND " &
                            "EXISTS (SELECT 1 FROM " & Tables.VencimentosDescontosCGA & " c INNER JOIN " & Tables.CodigosSituacaoCGA & " s ON c." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = s." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " " &
                            "WHERE (c." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " = v." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AND (s." & DALPESSOAL.CodigosSituacaoCGA.Columns.Tipo & " = 'P'))) AS TotalDesconto, " &
                            "ROUND(SUM(CASE WHEN (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '81') "

        ' TotalCGA takes the remuneration column for rows whose situation code is '81' and the
        ' discount column for every other code, then rounds to two decimals in SQL. Both totals
        ' arrive already rounded, so the comparison in code works on two-decimal values.
        SQL &= "THEN " & DALPESSOAL.VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " ELSE " & DALPESSOAL.VencimentosDescontosCGA.DescontoColumn.QualifiedName & " END), 2) AS TotalCGA, " &
                            DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " "

        ' The subquery that feeds TotalDesconto matches the funding source with an explicit
        ' both-NULL case, because NULL = NULL is not true in SQL and people without a funding
        ' source would otherwise get a null total. Its EXISTS clause keeps only salary records
        ' with a 'P' CGA row, mirroring the inner joins and filters of this outer query so both
        ' totals cover the same records.
        SQL &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        SQL &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        SQL &= Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        SQL &= Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        SQL &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        SQL &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "

        SQL &= "WHERE (" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND "
        SQL &= "(" & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 4) AND "
        ' Restricting the outer rows to 'P' situation types keeps TotalCGA to those rows. The same
        ' rule appears in the EXISTS clause above, and the two must change together.
        SQL &= "(" & Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Tipo & " = 'P') "

        ' One result row is produced per person and funding source, matching the correlation keys
        ' used by the TotalDesconto subquery.
        SQL &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
                            DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
                            DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))

        For Each dr As DataRow In dt.Rows

            Dim totalDesc As Double = 0
            Dim totalCGA As Double = 0
            Dim pkVenc As Integer = 0
            Dim pkFuncionario As Integer = 0
            Dim numProc As Integer = 0
            Dim nome As String = ""
            Dim isDocente As Boolean = False

            ' A null total, for example from a subquery that finds no lines, is taken as 0 here,
            ' so it is compared as zero rather than skipped.
            If dr("TotalDesconto") IsNot DBNull.Value Then totalDesc = CDbl(dr("TotalDesconto"))
            If dr("TotalCGA") IsNot DBNull.Value Then totalCGA = CDbl(dr("TotalCGA"))
            If dr("Pk_Vencimento") IsNot DBNull.Value Then pkVenc = CInt(dr("Pk_Vencimento"))
            If dr("Pk_Pessoal") IsNot DBNull.Value Then pkFuncionario = CInt(dr("Pk_Pessoal"))
            If dr("Numproc") IsNot DBNull.Value Then numProc = CInt(dr("Numproc"))
            If dr("Nome") IsNot DBNull.Value Then nome = CStr(dr("Nome"))
            If dr("Docente") IsNot DBNull.Value Then
                If Trim(CStr(dr("Docente"))) = "S" Then isDocente = True
            End If

            ' Example: TotalDesconto 120.50 and TotalCGA 120.50 are equal, so nothing is added.
            ' TotalDesconto 120.50 and TotalCGA 118.00 differ, so the person is listed.
            If totalDesc <> totalCGA Then
                ' The funding source goes into the displayed name as "Name (FF source)", and the
                ' last DTO argument stays empty, unlike the social security check, which passes it
                ' separately.
                Sol.Add(New DTOValidadorDadosFunc(pkVenc, pkFuncionario, numProc, nome & " (FF " & DataRows.Try(dr, "FonteFinanciamento", "") & ")", isDocente, 0, 0, 0, ""))

            End If
        Next

        Return Sol

    End Function


    ''' <summary>
    ''' Compares, per person, the total of type-5 discount lines with the sum of the IR detail
    ''' components for the same salary records, and lists each person where the two differ after
    ''' rounding to two decimals.
    ''' </summary>
    Private Function Check_DiferencasIRS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim Sol As New List(Of DTOValidadorDadosFunc)

        Dim Util As New Global_.UtilService

        Dim SQL As String = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " &
                            DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
                            DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "

        ' The current-year figure adds current, holiday and Christmas subsidy, retroactive
        ' adjustment, rescission and the CategoriaA68 amount. In SQL a NULL in any one of these
        ' makes that row's whole sum NULL, and SUM then skips the row.
        SQL &= "SUM(" & DALPESSOAL.VencimentosDesconto.Columns.Valor & ") AS TotalDesconto , " &
                            "SUM(" & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoCorrenteAno & " + " & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoSubFerias & " + " & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoSubNatal & " + " & DALPESSOAL.VencimentosDescontosIR.Columns.AcertoRetroativos & " + " & DALPESSOAL.VencimentosDescontosIR.Columns.TotalRescicao & " + " & DALPESSOAL.VencimentosDescontosIR.Columns.CategoriaA68Desconto & " ) AS DescontoCorrenteAno, "

        ' The prior-years figure adds the base prior-years amount and its holiday, Christmas,
        ' pensions and rescission prior-year parts, with the same NULL rule as the current-year
        ' sum.
        SQL &= "SUM(" & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoAnosAnteriores & " + " & DALPESSOAL.VencimentosDescontosIR.DescontoFeriasAAColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDescontosIR.DescontoNatalAAColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDescontosIR.DescontoPensoesAAColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDescontosIR.DescontoRescisaoAAColumn.QualifiedName & ") AS DescontoAnosAnteriores, "

        SQL &= "SUM(" & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoPensoes & ") AS DescontoPensoes, "

        ' Supplementary work for the current and for prior years come back as two columns and are
        ' added together in code.
        SQL &= "SUM(" & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoTrabSuplementar & ") AS DescontoTrabSupl, " &
                            "SUM(" & DALPESSOAL.VencimentosDescontosIR.Columns.DescontoTrabSuplementarAA & ") AS DescontoTrabSuplAA "

        ' Both sides are summed over the joined rows, so each discount line is paired with each IR
        ' detail row of the same salary record. With one of each per record, the sums are the
        ' plain totals.
        SQL &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        SQL &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        SQL &= Tables.VencimentosDescontosIR & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosIR & "." & DALPESSOAL.VencimentosDescontosIR.Columns.Fk_Vencimento & " INNER JOIN "
        SQL &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        SQL &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "

        SQL &= "WHERE (" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND "
        ' Only discount lines of type 5 feed TotalDesconto here. The IRSS check below uses type
        ' 555 against a different detail table.
        SQL &= "(" & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 5) "


        ' Unlike the two checks above, grouping is by person only, so every funding source of the
        ' month is folded into a single comparison.
        SQL &= "GROUP BY  " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))

        For Each dr As DataRow In dt.Rows

            Dim isDocente As Boolean = False

            ' Only the discount total is rounded on its own. The detail components are added first
            ' and rounded once, in the comparison below.
            Dim totalDesconto As Double = Util.Arredonda(DataRows.Try(dr, "TotalDesconto", 0R), 2)
            Dim descontoAnoCorrente As Double = DataRows.Try(dr, "DescontoCorrenteAno", 0R)
            Dim descontoAnosAnteriores As Double = DataRows.Try(dr, "DescontoAnosAnteriores", 0R)
            Dim descontoPensoes As Double = DataRows.Try(dr, "DescontoPensoes", 0R)

            ' Current-year and prior-years supplementary work are added here so the comparison
            ' uses one supplementary term.
            Dim descontoTrabSuplTotal As Double = DataRows.Try(dr, "DescontoTrabSupl", 0R) + DataRows.Try(dr, "DescontoTrabSuplAA", 0R)


            Dim pkVenc As Integer = DataRows.Try(dr, "Pk_Vencimento", 0)
            Dim pkFuncionario As Integer = DataRows.Try(dr, "Pk_Pessoal", 0)
            Dim numProc As Integer = DataRows.Try(dr, "Numproc", 0)
            Dim nome As String = DataRows.Try(dr, "Nome", "")

            If dr("Docente") IsNot DBNull.Value Then
                If Trim(CStr(dr("Docente"))) = "S" Then isDocente = True
            End If
            ' Example: TotalDesconto 250.00 with components 200 + 30 + 20 + 0 gives 250.00, so
            ' nothing is added. If pensions were 15 instead, the sum would be 245.00 and the
            ' person would be listed.
            If totalDesconto <> Util.Arredonda(descontoAnoCorrente + descontoAnosAnteriores + descontoPensoes + descontoTrabSuplTotal, 2) Then
                Sol.Add(New DTOValidadorDadosFunc(pkVenc, pkFuncionario, numProc, nome, isDocente, 0, 0, 0, ""))
            End If
        Next

        Return Sol

    End Function

    ''' <summary>
    ''' Same comparison as the IRS check, but against the IRSSupl detail table and discount type
    ''' 555, with no supplementary-work term.
    ''' </summary>
    Private Function Check_DiferencasIRSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim Sol As New List(Of DTOValidadorDadosFunc)

        Dim Util As New Global_.UtilService

        ' For any year before 2014 the check returns an empty list without querying.
        If Ano < 2014 Then Return Sol

        Dim SQL As String = "SELECT MIN(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", "

        ' The current-year figure adds the base discount, retroactive adjustment, holiday and
        ' Christmas amounts. A NULL in any of them drops that row from the SUM, as in the IRS
        ' check.
        SQL &= "SUM(" & DALPESSOAL.VencimentosDesconto.Columns.Valor & ") AS TotalDesconto , " &
                            "SUM(" & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.ValorDesconto & " + " & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.AcertoRetroativos & " + " & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.ValorDescontoFerias & " + " & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.ValorDescontoNatal & " ) AS DescontoCorrenteAno, "

        SQL &= "SUM(" & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.ValorDescontoAnosAnteriores & ") AS DescontoAnosAnteriores, " &
                "SUM(" & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.ValorDescontoPensoes & ") AS DescontoPensoes  "

        SQL &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        SQL &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        SQL &= Tables.VencimentosDescontosIRSSupl & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosIRSSupl & "." & DALPESSOAL.VencimentosDescontosIRSSupl.Columns.Fk_Vencimento & " INNER JOIN "
        SQL &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        SQL &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "

        SQL &= "WHERE (" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND "
        SQL &= "(" & Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND "
        ' Only type-555 discount lines are totalled. Grouping is again per person only, across all
        ' funding sources.
        SQL &= "(" & Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 555) "


        SQL &= "GROUP BY  " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                            Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))

        For Each dr As DataRow In dt.Rows

            Dim isDocente As Boolean = False

            Dim totalDesconto As Double = Util.Arredonda(DataRows.Try(dr, "TotalDesconto", 0R), 2)
            Dim descontoAnoCorrente As Double = DataRows.Try(dr, "DescontoCorrenteAno", 0R)
            Dim descontoAnosAnteriores As Double = DataRows.Try(dr, "DescontoAnosAnteriores", 0R)
            Dim descontoPensoes As Double = DataRows.Try(dr, "DescontoPensoes", 0R)


            Dim pkVenc As Integer = DataRows.Try(dr, "Pk_Vencimento", 0)
            Dim pkFuncionario As Integer = DataRows.Try(dr, "Pk_Pessoal", 0)
            Dim numProc As Integer = DataRows.Try(dr, "Numproc", 0)
            Dim nome As String = DataRows.Try(dr, "Nome", "")

            If dr("Docente") IsNot DBNull.Value Then
                If Trim(CStr(dr("Docente"))) = "S" Then isDocente = True
            End If
            ' Only current-year, prior-years and pensions amounts are compared with the discount
            ' total. Example: a total of 80.00 against 60 + 10 + 10 matches, so nothing is added.
            If totalDesconto <> Util.Arredonda(descontoAnoCorrente + descontoAnosAnteriores + descontoPensoes, 2) Then
                Sol.Add(New DTOValidadorDadosFunc(pkVenc, pkFuncionario, numProc, nome, isDocente, 0, 0, 0, ""))
            End If
        Next

        Return Sol

    End Function


End Class
End Namespace
