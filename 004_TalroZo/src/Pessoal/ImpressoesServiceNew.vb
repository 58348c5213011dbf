Imports InovarDal
Imports InovarDal.DALPESSOAL

Namespace Pessoal
''' <summary>The payroll prints' pieces for the IRS rules of 2026.</summary>
Public Class ImpressoesServiceNew

    ''' <summary>
    ''' The query of a payslip's IRS in its parts, as the 2026 payslip prints them (a line per part that is not zero:
    ''' the year's pay, earlier years', the holiday and Christmas subsidies', overtime's, and back pay's), with the
    ''' deductions table's columns (PK_Vencimento, Nome, Indice, VencimentoBase, TotalReceber, Observacoes, Cf,
    ''' Desconto, Valor, ObsVencDesconto, Ordem). Parameters @IDEscola, @Ano, @Mes, @PKPessoal (0: everyone), @FF (0: every source).
    ''' </summary>
    Public Function GetQuery_P030_IRS_Detalhe(ByVal PKPessoal As Integer, ByVal FF As Integer) As String
        ' Short aliases for the three table names, used to qualify every column in the SQL built
        ' below.
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, IR As String = Tables.VencimentosDescontosIR
        ' Each tuple gives one IRS part: the label printed in Desconto, the IR column that holds
        ' its amount, and its Ordem. The Ordem keeps a payslip's parts in this sequence once the
        ' rows are sorted.
        Dim Partes As New List(Of Tuple(Of String, String, Integer)) From {
            Tuple.Create("IRS", VencimentosDescontosIR.Columns.DescontoCorrenteAno, 1),
            Tuple.Create("IRS Anos Anteriores", VencimentosDescontosIR.Columns.DescontoAnosAnteriores, 2),
            Tuple.Create("IRS Sub. Férias", VencimentosDescontosIR.Columns.DescontoSubFerias, 3),
            Tuple.Create("IRS Sub. Natal", VencimentosDescontosIR.Columns.DescontoSubNatal, 4),
            Tuple.Create("IRS Trab. Suplementar", VencimentosDescontosIR.Columns.DescontoTrabSuplementar, 5),
            Tuple.Create("IRS Retroativos", VencimentosDescontosIR.Columns.AcertoRetroativos, 6)}
        ' Columns shared by every branch of the union. The text ends with a comma so that each
        ' branch can add its own Desconto, Valor, ObsVencDesconto and Ordem after it.
        Dim Comum As String = V & "." & Vencimento.Columns.Pk_Vencimento & " AS PK_Vencimento, " & V & "." & Vencimento.Columns.Nome & " AS Nome, " & V & "." & Vencimento.Columns.Indice & " AS Indice, " &
                              V & "." & Vencimento.Columns.VencimentoBase & " AS VencimentoBase, " & V & "." & Vencimento.Columns.TotalReceber & " AS TotalReceber, " & V & "." & Vencimento.Columns.Observacoes & " AS Observacoes, " &
                              P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Cf & " AS Cf, "
        ' FROM and WHERE text shared by every branch. Passing 0 in @PKPessoal or @FF disables that
        ' filter, so one query text serves a single person or everyone, and a single funding
        ' source or all of them.
        Dim De As String = " FROM " & V & " INNER JOIN " & IR & " ON " & IR & "." & VencimentosDescontosIR.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                           " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                           " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)" &
                           " AND (@PKPessoal = 0 OR " & V & "." & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) AND (@FF = 0 OR " & V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF)"
        ' Builds one SELECT per part and joins them with UNION ALL. Each branch keeps only rows
        ' where its own column is non-zero, with NULL counted as 0. The final ORDER BY applies to
        ' the whole union through the Nome and Ordem aliases. For example, a payslip with IRS 120
        ' and Sub. Natal 30 yields two rows, with Ordem 1 and 4.
        Return String.Join(" UNION ALL ", Partes.Select(Function(x) "SELECT " & Comum & "'" & x.Item1 & "' AS Desconto, " & IR & "." & x.Item2 & " AS Valor, '' AS ObsVencDesconto, " & x.Item3 & " AS Ordem" &
                                                                   De & " AND (ISNULL(" & IR & "." & x.Item2 & ", 0) <> 0)")) & " ORDER BY Nome, Ordem"
    End Function

    ''' <summary>
    ''' The Mapa 027 of a teaching group (the people whose record has that group): the month's allowances of the funding source by
    ''' rubric (abbreviation and name) beside its deductions by deduction, in the table given (TipoAbono, ValorAbono, TipoDesconto, ValorDesconto).
    ''' </summary>
    Public Function ImprimirMapa027(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal GrupoDocencia As String, ByVal dt As DataTable) As DataTable
        ' Short aliases for the six tables used by the two queries below.
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, VA As String = Tables.VencimentosAbono, TR As String = Tables.TabelaRubrica, VD As String = Tables.VencimentosDesconto, D As String = Tables.Desconto
        ' Join to Pessoal and WHERE clause appended to both queries. This makes allowances and
        ' deductions come from the same payslips: same school, month, funding source and teaching
        ' group.
        Dim Filtro As String = " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                               " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                               V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Gr & " = @Grupo)"
        ' Allowance totals per rubric, ordered by allowance kind. TipoAbono is also in the GROUP
        ' BY, so the same abbreviation and name under two kinds gives two rows.
        Dim Abonos As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
            "SELECT " & TR & "." & TabelaRubrica.Columns.Abreviatura & " AS Sigla, " & TR & "." & TabelaRubrica.Columns.Designacao & " AS Nome, SUM(" & VA & "." & VencimentosAbono.Columns.Valor & ") AS Total FROM " & VA &
            " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento &
            " INNER JOIN " & TR & " ON " & TR & "." & TabelaRubrica.Columns.Pk_TabelaRubrica & " = " & VA & "." & VencimentosAbono.Columns.Fk_Abono & Filtro &
            " GROUP BY " & TR & "." & TabelaRubrica.Columns.Abreviatura & ", " & TR & "." & TabelaRubrica.Columns.Designacao & ", " & TR & "." & TabelaRubrica.Columns.TipoAbono & " ORDER BY " & TR & "." & TabelaRubrica.Columns.TipoAbono,
            MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FF", FF), MilaLia.Core.SQL.Parameter("Grupo", GrupoDocencia))
        ' Deduction totals per deduction name, ordered by the deduction's Ordem, which is grouped
        ' on so it can be sorted by.
        Dim Descontos As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
            "SELECT " & D & "." & Desconto.Columns.DescontoX & " AS Desconto, SUM(" & VD & "." & VencimentosDesconto.Columns.Valor & ") AS Total FROM " & VD &
            " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VD & "." & VencimentosDesconto.Columns.Fk_Vencimento &
            " INNER JOIN " & D & " ON " & D & "." & Desconto.Columns.Pk_Desconto & " = " & VD & "." & VencimentosDesconto.Columns.Fk_Desconto & Filtro &
            " GROUP BY " & D & "." & Desconto.Columns.DescontoX & ", " & D & "." & Desconto.Columns.Ordem & " ORDER BY " & D & "." & Desconto.Columns.Ordem,
            MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FF", FF), MilaLia.Core.SQL.Parameter("Grupo", GrupoDocencia))
        ' Counts the allowance rows this method adds. The deductions loop uses it to decide
        ' whether to fill an existing row or add a new one.
        Dim NAbonos As Integer = 0
        For Each R As DataRow In Abonos.Rows
            ' Totals are rounded to 2 decimals before the zero test, so a sum that rounds to 0.00
            ' is left out.
            Dim Total As Double = GLOBAL_.UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Total", 0), 2)
            If Total = 0 Then Continue For
            ' Values are added by position, so dt must have its columns in the order TipoAbono,
            ' ValorAbono, TipoDesconto, ValorDesconto. The deduction side starts empty with a
            ' value of 0.
            dt.Rows.Add(MilaLia.Core.Extensions.Data.DataRows.Try(R, "Sigla", "") & " " & MilaLia.Core.Extensions.Data.DataRows.Try(R, "Nome", ""), Total, "", 0)
            NAbonos += 1
        Next
        Dim NDescontos As Integer = 0
        For Each R As DataRow In Descontos.Rows
            Dim Total As Double = GLOBAL_.UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Total", 0), 2)
            If Total = 0 Then Continue For
            ' Deductions are placed beside allowances by index. With 3 allowances and 5
            ' deductions, deductions 1 to 3 fill rows 0 to 2, and deductions 4 and 5 become new
            ' rows with an empty allowance side.
            If NDescontos < NAbonos Then
                dt.Rows(NDescontos)("TipoDesconto") = MilaLia.Core.Extensions.Data.DataRows.Try(R, "Desconto", "")
                dt.Rows(NDescontos)("ValorDesconto") = Total
            Else
                dt.Rows.Add("", 0, MilaLia.Core.Extensions.Data.DataRows.Try(R, "Desconto", ""), Total)
            End If
            NDescontos += 1
        Next
        ' Marks every added or edited row as unchanged before the table is handed back.
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' The Mapa 025-B from 2018, by the same rule as the earlier one: per payslip of the month and funding source (of the
    ''' teaching group, else of the bonds given) its allowances summed by kind, up to twelve kinds (the employer's CGA and
    ''' ADSE charges' rubrics under their own kinds, -3 and -33), each named by its print abbreviation, and the total.
    ''' </summary>
    Public Function ImprimirMapa025_B_V2(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal ListaIDVinculo As List(Of Integer), ByVal GrupoDocencia As String) As Dictionary(Of Dictionary(Of Integer, String), DataTable)
        ' Short aliases for the four tables used in the query.
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, VA As String = Tables.VencimentosAbono, TR As String = Tables.TabelaRubrica
        ' One result row per non-zero allowance line of a payslip, carrying the rubric's kind,
        ' internal code and abbreviation. Per-payslip grouping is done in memory further down.
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Pk_Vencimento & " AS PK_Vencimento, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS NumProc, " & V & "." & Vencimento.Columns.Nome & " AS Nome, " &
                          VA & "." & VencimentosAbono.Columns.Valor & " AS Valor, " & TR & "." & TabelaRubrica.Columns.TipoAbono & " AS TipoAbono, " & TR & "." & TabelaRubrica.Columns.CodigoInterno & " AS CodigoInterno, " &
                          TR & "." & TabelaRubrica.Columns.Abreviatura & " AS Abreviatura FROM " & V & " INNER JOIN " & VA & " ON " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " INNER JOIN " & TR & " ON " & TR & "." & TabelaRubrica.Columns.Pk_TabelaRubrica & " = " & VA & "." & VencimentosAbono.Columns.Fk_Abono &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                          V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & VA & "." & VencimentosAbono.Columns.Valor & " <> 0)"
        ' A missing bond list is treated as empty.
        Dim Vinculos As List(Of Integer) = If(ListaIDVinculo, New List(Of Integer))
        ' A non-blank teaching group takes precedence, and the bond list is then ignored.
        If Trim(GrupoDocencia) <> "" Then
            S &= " AND (" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Gr & " = @Grupo)"
        Else
            ' Each bond gets a parameter named @Vinculo0, @Vinculo1 and so on, matching the
            ' parameters built below. An empty list becomes IN (0), which keeps the SQL valid and
            ' matches only payslips whose bond key is 0.
            S &= " AND (" & V & "." & Vencimento.Columns.Fk_Vinculo & " IN (" & If(Vinculos.Count = 0, "0", String.Join(",", Vinculos.Select(Function(x, j) "@Vinculo" & j))) & "))"
        End If
        ' Kinds are read in ascending TipoAbono order, so they claim the twelve columns in that
        ' order. The remapping to -3 and -33 happens later, so those kinds take the column
        ' position of the first matching rubric's original kind.
        S &= " ORDER BY " & TR & "." & TabelaRubrica.Columns.TipoAbono
        ' @Grupo is always supplied, as "" when the group is Nothing, even when the SQL does not
        ' use it.
        Dim T As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, {MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano),
                                                MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FF", FF), MilaLia.Core.SQL.Parameter("Grupo", If(GrupoDocencia, ""))}.
                                                Concat(Vinculos.Select(Function(x, j) MilaLia.Core.SQL.Parameter("Vinculo" & j, CInt(x)))).ToArray())
        Dim Rubricas As New RubricasVencimentosService
        Dim Tipos As New Dictionary(Of Integer, String)
        Dim Linhas As New List(Of Tuple(Of Integer, String, String, Integer, Double))
        For Each R As DataRow In T.Rows
            ' TipoAbono is read as a Double and converted with CInt, with 0 when it is missing.
            Dim Tipo As Integer = CInt(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "TipoAbono", 0))
            ' The internal code is trimmed before matching. The listed codes override the rubric's
            ' own kind, pooling those rubrics under -3 or -33.
            Select Case Trim(MilaLia.Core.Extensions.Data.DataRows.Try(R, "CodigoInterno", ""))
                Case "ND230", "ND240", "ND620", "ND630", "D890", "ND1010" : Tipo = -3
                Case "D900", "ND1020" : Tipo = -33
            End Select
            ' Only the first twelve distinct kinds get a column, named by the abbreviation of the
            ' first row met for that kind. Lines of any later kind are still collected but match
            ' no key, so they count in no column and not in the Total.
            If Not Tipos.ContainsKey(Tipo) AndAlso Tipos.Count < 12 Then Tipos.Add(Tipo, Rubricas.GetSiglaAbonoParaImpressaoFolhas(Tipo, MilaLia.Core.Extensions.Data.DataRows.Try(R, "Abreviatura", "")))
            ' Tuple fields: payslip key, process number as text, name, kind (after remapping), and
            ' value.
            Linhas.Add(Tuple.Create(MilaLia.Core.Extensions.Data.DataRows.Try(R, "PK_Vencimento", 0), CStr(MilaLia.Core.Extensions.Data.DataRows.Try(R, "NumProc", 0)),
                                    MilaLia.Core.Extensions.Data.DataRows.Try(R, "Nome", ""), Tipo, MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Valor", 0)))
        Next
        ' Pads Tipos to exactly twelve keys using placeholder keys 1000 plus the position, each
        ' with an empty name. For example, with 5 kinds found, keys 1005 to 1011 are added. No
        ' line carries these keys, so their columns are always 0.
        Dim i As Integer = Tipos.Count
        Do While i <= 11
            Tipos.Add(i + 1000, "")
            i += 1
        Loop
        ' Output layout: Numero, Nome, twelve amount columns, then Total. Rows below are added by
        ' position in this order.
        Dim DT As New DataTable
        DT.Columns.Add("Numero", GetType(String))
        DT.Columns.Add("Nome", GetType(String))
        For n As Integer = 1 To 12
            DT.Columns.Add("EntidadeDescontos" & n, GetType(Double))
        Next
        DT.Columns.Add("Total", GetType(Double))
        ' One output row per payslip. The key also holds NumProc and Nome so they can be printed
        ' without another lookup.
        For Each G In Linhas.GroupBy(Function(l) Tuple.Create(l.Item1, l.Item2, l.Item3))
            Dim Linha As New List(Of Object) From {G.Key.Item2, G.Key.Item3}
            Dim Total As Double = 0
            ' The n-th key of Tipos fills EntidadeDescontosn. The caller pairs the returned Tipos
            ' names with the columns by this same enumeration.
            For Each K As Integer In Tipos.Keys
                Dim Valor As Double = G.Where(Function(l) l.Item4 = K).Sum(Function(l) l.Item5)
                ' Each column is rounded separately, but Total sums the unrounded values and is
                ' rounded once. It can therefore differ by a cent from the sum of the printed
                ' columns.
                Linha.Add(GLOBAL_.UtilService.Arredonda(Valor, 2))
                Total += Valor
            Next
            Linha.Add(GLOBAL_.UtilService.Arredonda(Total, 2))
            DT.Rows.Add(Linha.ToArray())
        Next
        ' Sorting through the default view and copying it with ToTable orders the payslips by
        ' name, because the grouping produced them in tuple order.
        Dim dv As DataView = DT.DefaultView
        dv.Sort = "Nome"
        ' Single-entry dictionary: the twelve column names keyed by kind, mapped to the sorted
        ' table.
        Return New Dictionary(Of Dictionary(Of Integer, String), DataTable) From {{Tipos, dv.ToTable()}}
    End Function

End Class

End Namespace
