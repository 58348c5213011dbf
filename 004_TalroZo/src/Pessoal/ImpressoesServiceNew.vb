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

End Class
End Namespace
