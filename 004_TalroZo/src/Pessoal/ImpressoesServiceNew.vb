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
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, IR As String = Tables.VencimentosDescontosIR
        Dim Partes As New List(Of Tuple(Of String, String, Integer)) From {
            Tuple.Create("IRS", VencimentosDescontosIR.Columns.DescontoCorrenteAno, 1),
            Tuple.Create("IRS Anos Anteriores", VencimentosDescontosIR.Columns.DescontoAnosAnteriores, 2),
            Tuple.Create("IRS Sub. Férias", VencimentosDescontosIR.Columns.DescontoSubFerias, 3),
            Tuple.Create("IRS Sub. Natal", VencimentosDescontosIR.Columns.DescontoSubNatal, 4),
            Tuple.Create("IRS Trab. Suplementar", VencimentosDescontosIR.Columns.DescontoTrabSuplementar, 5),
            Tuple.Create("IRS Retroativos", VencimentosDescontosIR.Columns.AcertoRetroativos, 6)}
        Dim Comum As String = V & "." & Vencimento.Columns.Pk_Vencimento & " AS PK_Vencimento, " & V & "." & Vencimento.Columns.Nome & " AS Nome, " & V & "." & Vencimento.Columns.Indice & " AS Indice, " &
                              V & "." & Vencimento.Columns.VencimentoBase & " AS VencimentoBase, " & V & "." & Vencimento.Columns.TotalReceber & " AS TotalReceber, " & V & "." & Vencimento.Columns.Observacoes & " AS Observacoes, " &
                              P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Cf & " AS Cf, "
        Dim De As String = " FROM " & V & " INNER JOIN " & IR & " ON " & IR & "." & VencimentosDescontosIR.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                           " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                           " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)" &
                           " AND (@PKPessoal = 0 OR " & V & "." & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) AND (@FF = 0 OR " & V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF)"
        Return String.Join(" UNION ALL ", Partes.Select(Function(x) "SELECT " & Comum & "'" & x.Item1 & "' AS Desconto, " & IR & "." & x.Item2 & " AS Valor, '' AS ObsVencDesconto, " & x.Item3 & " AS Ordem" &
                                                                   De & " AND (ISNULL(" & IR & "." & x.Item2 & ", 0) <> 0)")) & " ORDER BY Nome, Ordem"
    End Function

    ''' <summary>
    ''' The Mapa 027 of a teaching group (the people whose record has that group): the month's allowances of the funding source by
    ''' rubric (abbreviation and name) beside its deductions by deduction, in the table given (TipoAbono, ValorAbono, TipoDesconto, ValorDesconto).
    ''' </summary>
    Public Function ImprimirMapa027(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal GrupoDocencia As String, ByVal dt As DataTable) As DataTable
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, VA As String = Tables.VencimentosAbono, TR As String = Tables.TabelaRubrica, VD As String = Tables.VencimentosDesconto, D As String = Tables.Desconto
        Dim Filtro As String = " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                               " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                               V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Gr & " = @Grupo)"
        Dim Abonos As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
            "SELECT " & TR & "." & TabelaRubrica.Columns.Abreviatura & " AS Sigla, " & TR & "." & TabelaRubrica.Columns.Designacao & " AS Nome, SUM(" & VA & "." & VencimentosAbono.Columns.Valor & ") AS Total FROM " & VA &
            " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento &
            " INNER JOIN " & TR & " ON " & TR & "." & TabelaRubrica.Columns.Pk_TabelaRubrica & " = " & VA & "." & VencimentosAbono.Columns.Fk_Abono & Filtro &
            " GROUP BY " & TR & "." & TabelaRubrica.Columns.Abreviatura & ", " & TR & "." & TabelaRubrica.Columns.Designacao & ", " & TR & "." & TabelaRubrica.Columns.TipoAbono & " ORDER BY " & TR & "." & TabelaRubrica.Columns.TipoAbono,
            MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FF", FF), MilaLia.Core.SQL.Parameter("Grupo", GrupoDocencia))
        Dim Descontos As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
            "SELECT " & D & "." & Desconto.Columns.DescontoX & " AS Desconto, SUM(" & VD & "." & VencimentosDesconto.Columns.Valor & ") AS Total FROM " & VD &
            " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VD & "." & VencimentosDesconto.Columns.Fk_Vencimento &
            " INNER JOIN " & D & " ON " & D & "." & Desconto.Columns.Pk_Desconto & " = " & VD & "." & VencimentosDesconto.Columns.Fk_Desconto & Filtro &
            " GROUP BY " & D & "." & Desconto.Columns.DescontoX & ", " & D & "." & Desconto.Columns.Ordem & " ORDER BY " & D & "." & Desconto.Columns.Ordem,
            MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FF", FF), MilaLia.Core.SQL.Parameter("Grupo", GrupoDocencia))
        Dim NAbonos As Integer = 0
        For Each R As DataRow In Abonos.Rows
            Dim Total As Double = GLOBAL_.UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Total", 0), 2)
            If Total = 0 Then Continue For
            dt.Rows.Add(MilaLia.Core.Extensions.Data.DataRows.Try(R, "Sigla", "") & " " & MilaLia.Core.Extensions.Data.DataRows.Try(R, "Nome", ""), Total, "", 0)
            NAbonos += 1
        Next
        Dim NDescontos As Integer = 0
        For Each R As DataRow In Descontos.Rows
            Dim Total As Double = GLOBAL_.UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Total", 0), 2)
            If Total = 0 Then Continue For
            If NDescontos < NAbonos Then
                dt.Rows(NDescontos)("TipoDesconto") = MilaLia.Core.Extensions.Data.DataRows.Try(R, "Desconto", "")
                dt.Rows(NDescontos)("ValorDesconto") = Total
            Else
                dt.Rows.Add("", 0, MilaLia.Core.Extensions.Data.DataRows.Try(R, "Desconto", ""), Total)
            End If
            NDescontos += 1
        Next
        dt.AcceptChanges()
        Return dt
    End Function

End Class
End Namespace
