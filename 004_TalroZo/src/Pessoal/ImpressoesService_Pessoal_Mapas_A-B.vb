' Builds the report tables for four printed maps from the payroll data of one school, year and
' month. Each public method returns a new DataTable whose column layout the report expects. The
' two 036 methods query payslips joined to their withholding rows and split each person's amount
' between financing-source columns chosen through FFService and UtilVencimentosService. They keep
' only rows with a nonzero total. Before totalling, the IRS variant rewrites the fetched
' withholding values in memory for years from 2019, using a second SQL query to find people with
' retroactive payments. Map 038 reshapes the lines returned by
' UtilVencimentosCGAService.DaFicheiroCGA, and map 041 lists one discount per person.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports SisoDb
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL

Imports System.Data.OleDb
Imports TalroZo.GLOBAL_

Namespace Pessoal
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Imprime Mapa 036_IRS
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <param name="IRS_H"></param>
        ''' <returns></returns>
        Public Function ImprimirMapa036_IRS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal IRS_H As Boolean) As DataTable

            ' The schema is fixed before any row is added. Rows then follow the Nome order of the
            ' query: the TipoA columns take the IRS part and the TipoH columns take the pension
            ' part held in Val_E68.
            Dim Dt As New DataTable
            Dim UtilService As New UtilService


            Dt.Columns.Add("Nome", GetType(String))
            Dt.Columns.Add("Importancia", GetType(Double))
            Dt.Columns.Add("Valor111TipoA", GetType(Double))
            Dt.Columns.Add("Valor123TipoA", GetType(Double))
            Dt.Columns.Add("Valor242TipoA", GetType(Double))
            Dt.Columns.Add("Valor111TipoH", GetType(Double))
            Dt.Columns.Add("Valor123TipoH", GetType(Double))
            Dt.Columns.Add("Valor242TipoH", GetType(Double))
            Dt.AcceptChanges()


            ' Returns one row per payslip of the school, year and month that has a joined
            ' VencimentosDescontosIR row, sorted by name. The year-dependent blocks below edit
            ' these rows in place, so they must run before the totals loop reads them.
            Dim VencimentosDS As DataSet =
            DB.Select(
                Vencimento.Columns.Fk_Pessoal,
                Vencimento.Columns.Nome,
                Vencimento.Columns.FonteFinanciamento,
                VencimentosDescontosIR.Columns.DescontoAnosAnteriores,
                VencimentosDescontosIR.Columns.DescontoCorrenteAno,
                VencimentosDescontosIR.Columns.DescontoPensoes,
                VencimentosDescontosIR.AcertoRetroativosColumn.QualifiedName,
                VencimentosDescontosIR.Columns.DescontoSubFerias,
                VencimentosDescontosIR.Columns.DescontoSubNatal,
                VencimentosDescontosIR.TotalRescicaoColumn.QualifiedName,
                VencimentosDescontosIR.AcertoRetroativosPensoesColumn.QualifiedName,
                VencimentosDescontosIR.DescontoTrabSuplementarColumn.QualifiedName,
                VencimentosDescontosIR.DescontoTrabSuplementarAAColumn.QualifiedName,
                VencimentosDescontosIR.CategoriaA68DescontoColumn.QualifiedName,
                VencimentosDescontosIR.DescontoFeriasAAColumn.QualifiedName,
                VencimentosDescontosIR.DescontoNatalAAColumn.QualifiedName,
                VencimentosDescontosIR.DescontoRescisaoAAColumn.QualifiedName,
                VencimentosDescontosIR.DescontoPensoesAAColumn.QualifiedName,
                VencimentosDescontosIR.DescontoA68AAColumn.QualifiedName
            ) _
            .From(Vencimento.Schema) _
            .InnerJoin(VencimentosDescontosIR.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
            .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Vencimento.Columns.Ano).IsEqualTo(Ano) _
            .And(Vencimento.Columns.Mes).IsEqualTo(Mes) _
            .OrderAsc(Vencimento.Columns.Nome) _
            .ExecuteDataSet()

            ' Quando for ano >= 2025 retirar pensoes de ano anterior apenas de quem recebeu o retroativos
            If Ano >= 2025 Then
                ' Lists people whose payslip this month carries a nonzero abono whose rubric is
                ' flagged retroactive and has one of the two listed internal codes. HAVING drops
                ' people whose summed DescontoPensoesAA is zero. Only FK_Pessoal is read from the
                ' result; Total serves only the HAVING test. School, year and month are bound as
                ' parameters, while table and column names are concatenated.
                Dim SQL_Pensoes_A = "SELECT " & Vencimento.Fk_PessoalColumn.QualifiedName _
                    & ", SUM(" & VencimentosDescontosIR.DescontoPensoesAAColumn.QualifiedName & ") AS Total "
                SQL_Pensoes_A &= "FROM " & Tables.VencimentosDescontosIR & " INNER JOIN "
                SQL_Pensoes_A &= Tables.Vencimento & " ON " & VencimentosDescontosIR.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.VencimentosAbono & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.TabelaRubrica & " ON " & VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "
                SQL_Pensoes_A &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & TabelaRubrica.RetroactivoColumn.QualifiedName & " <> 0)  "
                SQL_Pensoes_A &= " AND (" & VencimentosAbono.ValorColumn.QualifiedName & " <> 0) AND (" & TabelaRubrica.CodigoInternoColumn.QualifiedName & " IN ('ND150', 'D100')) "
                SQL_Pensoes_A &= "GROUP BY " & Vencimento.Fk_PessoalColumn.QualifiedName & " "
                SQL_Pensoes_A &= "HAVING (SUM(" & VencimentosDescontosIR.DescontoPensoesAAColumn.QualifiedName & ") <> 0) "

                Dim dtPensoes_A = MilaLia.Core.SQL.Q(
                    SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                    SQL_Pensoes_A,
                    SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Mes", Mes), SQL.Parameter("Ano", Ano)
                )

                ' DataTable.Select returns an array of the matching rows, so zeroing the filtered
                ' column inside the inner loop does not disturb the iteration. Rows whose
                ' DescontoPensoesAA is zero or less are left as they are. Example: DescontoPensoes
                ' 40 and DescontoPensoesAA 15 become 55 and 0 when IRS_H is True, and 40 and 0
                ' when it is False.
                For Each Row As DataRow In dtPensoes_A.Rows
                    Dim IDPessoal = MilaLia.Core.Extensions.Data.DataRows.[Try](Row, "FK_Pessoal", 0)
                    For Each Row2 As DataRow In VencimentosDS.Tables(0).Select("FK_Pessoal = " & IDPessoal & " AND " & VencimentosDescontosIR.Columns.DescontoPensoesAA & " > 0 ")
                        If IRS_H Then
                            Row2(VencimentosDescontosIR.Columns.DescontoPensoes) = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row2, VencimentosDescontosIR.Columns.DescontoPensoes, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row2, VencimentosDescontosIR.Columns.DescontoPensoesAA, 0)

                        End If
                        ' Zeroed for the matched rows in both modes, once the earlier-year
                        ' pension amount has been counted as pension withholding. Earlier-year
                        ' regular withholding stays in the IRS sum.
                        Row2(VencimentosDescontosIR.Columns.DescontoPensoesAA) = 0
                    Next
                Next

                ' Commits the in-place edits so the rows are in Unchanged state. The totals loop
                ' reads the edited values either way.
                VencimentosDS.Tables(0).AcceptChanges()

            ElseIf Ano >= 2019 Then

                ' Selects people the same way as the branch above. Here, however, the HAVING test
                ' and the later adjustment use DescontoAnosAnteriores, which, unlike
                ' DescontoPensoesAA, is part of the IRS sum.
                Dim SQL_Pensoes_A = "SELECT " & Vencimento.Fk_PessoalColumn.QualifiedName _
                    & ", SUM(" & VencimentosDescontosIR.DescontoAnosAnterioresColumn.QualifiedName & ") AS Total "
                SQL_Pensoes_A &= "FROM " & Tables.VencimentosDescontosIR & " INNER JOIN "
                SQL_Pensoes_A &= Tables.Vencimento & " ON " & VencimentosDescontosIR.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.VencimentosAbono & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
                SQL_Pensoes_A &= Tables.TabelaRubrica & " ON " & VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "
                SQL_Pensoes_A &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & TabelaRubrica.RetroactivoColumn.QualifiedName & " <> 0)  "
                SQL_Pensoes_A &= " AND (" & VencimentosAbono.ValorColumn.QualifiedName & " <> 0) AND (" & TabelaRubrica.CodigoInternoColumn.QualifiedName & " IN ('ND150', 'D100')) "
                SQL_Pensoes_A &= "GROUP BY " & Vencimento.Fk_PessoalColumn.QualifiedName & " "
                SQL_Pensoes_A &= "HAVING (SUM(" & VencimentosDescontosIR.DescontoAnosAnterioresColumn.QualifiedName & ") <> 0) "

                Dim dtPensoes_A = MilaLia.Core.SQL.Q(
                    SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                    SQL_Pensoes_A,
                    SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Mes", Mes), SQL.Parameter("Ano", Ano)
                )

                ' For matched rows with a positive DescontoAnosAnteriores, the amount leaves the
                ' IRS sum. Example with DescontoCorrenteAno 100, DescontoAnosAnteriores 20,
                ' DescontoPensoes 10 and no other amounts: with IRS_H True, Val_IRS is 100 and
                ' Val_E68 is 30. With IRS_H False, Val_IRS is 100 and Val_E68 is 10, so the 20
                ' appears in neither part.
                For Each Row As DataRow In dtPensoes_A.Rows
                    Dim IDPessoal = MilaLia.Core.Extensions.Data.DataRows.[Try](Row, "FK_Pessoal", 0)
                    For Each Row2 As DataRow In VencimentosDS.Tables(0).Select("FK_Pessoal = " & IDPessoal & " AND " & VencimentosDescontosIR.Columns.DescontoAnosAnteriores & " > 0 ")
                        If IRS_H Then
                            Row2(VencimentosDescontosIR.Columns.DescontoPensoes) = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row2, VencimentosDescontosIR.Columns.DescontoPensoes, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row2, VencimentosDescontosIR.Columns.DescontoAnosAnteriores, 0)

                        End If
                        Row2(VencimentosDescontosIR.Columns.DescontoAnosAnteriores) = 0
                    Next
                Next

                ' Commits the edits of this branch, as in the branch above.
                VencimentosDS.Tables(0).AcceptChanges()

            End If


            ' Each payslip row yields at most one output row. A row is skipped by the
            ' year-and-mode filter, by an empty name or by a zero rounded total.
            For Each Row As DataRow In VencimentosDS.Tables(0).Rows

                Dim Nome As String = MilaLia.Core.Extensions.Data.DataRows.[Try](Of String)(Row, Vencimento.Columns.Nome, "")
                ' Adds thirteen withholding columns, each read with a default of 0, and passes the
                ' sum through UtilService.Arredonda with 0 as its second argument. The pension
                ' amounts are kept apart in Val_E68, which is not rounded on its own.
                Dim Val_IRS As Double = UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIR.Columns.DescontoCorrenteAno, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIR.Columns.DescontoSubFerias, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIR.Columns.DescontoSubNatal, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIR.Columns.DescontoAnosAnteriores, 0) + (MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativos", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "TotalRescicao", 0)) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoTrabSuplementar", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoTrabSuplementarAA", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "CategoriaA68Desconto", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoFeriasAA", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoNatalAA", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoRescisaoAA", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "DescontoA68AA", 0), 0)
                Dim Val_E68 As Double = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIR.Columns.DescontoPensoes, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativosPensoes", 0)
                ' FF is matched below against year-dependent codes; a missing value reads as 0.
                Dim FF As Integer = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Integer)(Row, Vencimento.Columns.FonteFinanciamento, 0)

                Dim Val_IRS111 As Double = 0
                Dim Val_IRS123 As Double = 0
                Dim Val_IRS_242 As Double = 0
                Dim Val_E68_111 As Double = 0
                Dim Val_E68_123 As Double = 0
                Dim Val_E68_242 As Double = 0

                ' From 2019 the mode decides who appears. Val_IRS 0 with Val_E68 50 is kept only
                ' when IRS_H is True. Val_IRS 120 with Val_E68 30 is kept in both modes, with
                ' Importancia 150. Val_IRS 120 with Val_E68 0 is kept only when IRS_H is False.
                ' Before 2019, IRS_H has no effect anywhere in this method.
                If Ano >= 2019 Then

                    If IRS_H Then
                        If Val_E68 = 0 Then
                            Continue For
                        End If
                    Else
                        If Val_E68 <> 0 AndAlso Val_IRS = 0 Then
                            Continue For
                        End If
                    End If
                End If

                If Nome <> "" Then


                    ' The case expressions are evaluated at run time in order, and the first match
                    ' wins. A code matching none of the three still produces a row when its total
                    ' is nonzero, with Importancia filled and all six split columns at 0.
                    Select Case FF
                        Case FFService.GetFF_111(Ano, "")
                            Val_IRS111 = Val_IRS
                            Val_E68_111 = Val_E68
                        Case FFService.GetFF_123(Ano, Mes, "")
                            Val_IRS123 = Val_IRS
                            Val_E68_123 = Val_E68
                        Case UtilVencimentosService.GetFF242(Ano)
                            Val_IRS_242 = Val_IRS
                            Val_E68_242 = Val_E68
                    End Select

                    ' Importancia passes both parts through Arredonda again, while the TipoH
                    ' columns keep Val_E68 as read. The split columns can therefore differ from
                    ' Importancia by that rounding.
                    Dim Total As Double = UtilService.Arredonda(Val_IRS + Val_E68, 0)

                    If Total <> 0 Then

                        Dt.Rows.Add(Nome, Total, Val_IRS111, Val_IRS123, Val_IRS_242, Val_E68_111, Val_E68_123, Val_E68_242)

                    End If


                End If

            Next


            ' Marks the added rows Unchanged before the table is returned.
            Dt.AcceptChanges()

            Return Dt

        End Function

        ''' <summary>
        ''' Imprime Mapa 036_IRSS
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        Public Function ImprimirMapa036_IRSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As DataTable

            ' Uses the same output layout as the IRS map: the TipoA columns hold the IRSS amount
            ' and the TipoH columns hold the pension amount.
            Dim Dt As New DataTable
            Dim UtilService As New UtilService


            Dt.Columns.Add("Nome", GetType(String))
            Dt.Columns.Add("Importancia", GetType(Double))
            Dt.Columns.Add("Valor111TipoA", GetType(Double))
            Dt.Columns.Add("Valor123TipoA", GetType(Double))
            Dt.Columns.Add("Valor242TipoA", GetType(Double))
            Dt.Columns.Add("Valor111TipoH", GetType(Double))
            Dt.Columns.Add("Valor123TipoH", GetType(Double))
            Dt.Columns.Add("Valor242TipoH", GetType(Double))
            Dt.AcceptChanges()


            ' Reads VencimentosDescontosIRSSupl instead of VencimentosDescontosIR. There is no
            ' year-dependent rewriting and no mode flag, so every named row with a nonzero total
            ' is listed.
            Dim VencimentosDS As DataSet =
            DB.Select(
                Vencimento.Columns.Fk_Pessoal,
                Vencimento.Columns.Nome,
                Vencimento.Columns.FonteFinanciamento,
                VencimentosDescontosIRSSupl.Columns.ValorDescontoAnosAnteriores,
                VencimentosDescontosIRSSupl.Columns.ValorDesconto,
                VencimentosDescontosIRSSupl.Columns.ValorDescontoFerias,
                VencimentosDescontosIRSSupl.Columns.ValorDescontoNatal,
                VencimentosDescontosIRSSupl.Columns.ValorDescontoPensoes,
                VencimentosDescontosIRSSupl.AcertoRetroativosColumn.QualifiedName,
                VencimentosDescontosIRSSupl.AcertoRetroativosFeriasColumn.QualifiedName,
                VencimentosDescontosIRSSupl.AcertoRetroativosNatalColumn.QualifiedName,
                VencimentosDescontosIRSSupl.AcertoRetroativosPensoesColumn.QualifiedName
            ) _
            .From(Vencimento.Schema) _
            .InnerJoin(VencimentosDescontosIRSSupl.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
            .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Vencimento.Columns.Ano).IsEqualTo(Ano) _
            .And(Vencimento.Columns.Mes).IsEqualTo(Mes) _
            .OrderAsc(Vencimento.Columns.Nome) _
                    .ExecuteDataSet()

            For Each Row As DataRow In VencimentosDS.Tables(0).Rows

                Dim Nome As String = MilaLia.Core.Extensions.Data.DataRows.[Try](Of String)(Row, Vencimento.Columns.Nome, "")
                ' Sums seven columns and truncates the result with Math.Floor, which rounds toward
                ' negative infinity: 12.7 becomes 12 and -3.2 becomes -4.
                Dim Val_IRSS As Double = Math.Floor(MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIRSSupl.Columns.ValorDesconto, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIRSSupl.Columns.ValorDescontoAnosAnteriores, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIRSSupl.Columns.ValorDescontoFerias, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIRSSupl.Columns.ValorDescontoNatal, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativos", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativosFerias", 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativosNatal", 0))
                ' Val_E68 is not truncated, so the TipoH columns can carry decimals while
                ' Importancia is floored from the combined sum. Example: Val_IRSS 100 and Val_E68
                ' 10.6 give Importancia 110, with 10.6 in the TipoH column.
                Dim Val_E68 As Double = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, VencimentosDescontosIRSSupl.Columns.ValorDescontoPensoes, 0) + MilaLia.Core.Extensions.Data.DataRows.[Try](Of Double)(Row, "AcertoRetroativosPensoes", 0)
                Dim FF As Integer = MilaLia.Core.Extensions.Data.DataRows.[Try](Of Integer)(Row, Vencimento.Columns.FonteFinanciamento, 0)

                Dim Val_IRSS111 As Double = 0
                Dim Val_IRSS123 As Double = 0
                Dim Val_IRSS_242 As Double = 0
                Dim Val_E68_111 As Double = 0
                Dim Val_E68_123 As Double = 0
                Dim Val_E68_242 As Double = 0


                If Nome <> "" Then


                    ' The first matching financing code wins. An unmatched code leaves the six
                    ' split columns at 0 while Importancia is still filled.
                    Select Case FF
                        Case FFService.GetFF_111(Ano, "")
                            Val_IRSS111 = Val_IRSS
                            Val_E68_111 = Val_E68
                        Case FFService.GetFF_123(Ano, Mes, "")
                            Val_IRSS123 = Val_IRSS
                            Val_E68_123 = Val_E68
                        Case UtilVencimentosService.GetFF242(Ano)
                            Val_IRSS_242 = Val_IRSS
                            Val_E68_242 = Val_E68
                    End Select

                    ' The floor is taken of the combined sum, so a row whose pension part alone is
                    ' between 0 and 1, with Val_IRSS 0, floors to 0 and is dropped.
                    Dim Total As Double = Math.Floor(Val_IRSS + Val_E68)

                    If Total <> 0 Then

                        Dt.Rows.Add(Nome, Total, Val_IRSS111, Val_IRSS123, Val_IRSS_242, Val_E68_111, Val_E68_123, Val_E68_242)

                    End If


                End If

            Next

            ' Marks the added rows Unchanged before the table is returned.
            Dt.AcceptChanges()

            Return Dt

        End Function


        ''' <summary>
        ''' Imprimir Mapa 038
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="FF"></param>
        ''' <returns></returns>
        Public Function ImprimirMapa038(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer) As DataTable

            ' Lists every line of the file built by DaFicheiroCGA. When FF matches one of the
            ' known codes for the period, the amounts on each line are narrowed to that financing
            ' source.
            Dim Dt As New DataTable
            Dim UtilVencimentosCGAService As New UtilVencimentosCGAService

            Dt.Columns.Add("NUB", GetType(String))
            Dt.Columns.Add("Nome", GetType(String))
            Dt.Columns.Add("Tipo", GetType(String))
            Dt.Columns.Add("Data", GetType(String))
            Dt.Columns.Add("FF", GetType(String))
            Dt.Columns.Add("Remuneracao", GetType(Double))
            Dt.Columns.Add("Desconto", GetType(Double))
            Dt.Columns.Add("EP", GetType(Double))
            Dt.Columns.Add("TotalEP", GetType(Double))
            Dt.Columns.Add("NumeroDias", GetType(Double))
            Dt.Columns.Add("TotalDesconto", GetType(Double))
            Dt.AcceptChanges()

            Dim OFicheiroCGA As DTOFicheiroCGA = UtilVencimentosCGAService.DaFicheiroCGA(IDEscola, Ano, Mes, True, "", False)

            Dim TotalEP As Double = 0
            Dim TotalDesconto As Double = 0

            ' Each line starts from its final figures and its own Fonte_Financiamento. FF is the
            ' method parameter, not the line's own source, so a matching FF switches every line to
            ' the fields of that source and relabels its FF column alike.
            For Each Beneficiario As DTOLinhaFicheiroCGA In OFicheiroCGA.FicheiroCGA_Valores

                Dim Remuneracao As Double = Beneficiario.Remuneracao_Final
                Dim QuotaFinal As Double = Beneficiario.Quota_Final
                Dim Contribuicao As Double = Beneficiario.Contribuicao_Final

                Dim FF_ As String = Beneficiario.Fonte_Financiamento
                ' For Codigo_Situacao "81", the amount added to TotalDesconto is the remuneration
                ' rather than the quota. The Desconto column of the row still shows QuotaFinal.
                Dim Desconto = If(Beneficiario.Codigo_Situacao = "81", Beneficiario.Remuneracao_Final, QuotaFinal)

                Select Case FF
                    Case FFService.GetFF_111(Ano, "")
                        Remuneracao = Beneficiario.Remuneracao_111
                        QuotaFinal = Beneficiario.Quota_111
                        Contribuicao = Beneficiario.Contribuicao_111
                        FF_ = FFService.GetFF_111(Ano, "")
                        Desconto = If(Beneficiario.Codigo_Situacao = "81", Beneficiario.Remuneracao_111, QuotaFinal)

                    Case FFService.GetFF_123(Ano, Mes, "")
                        Remuneracao = Beneficiario._Remuneracao123
                        QuotaFinal = Beneficiario._Quota123
                        Contribuicao = Beneficiario._Contribuicao123
                        FF_ = FFService.GetFF_123(Ano, Mes, "")
                        Desconto = If(Beneficiario.Codigo_Situacao = "81", Beneficiario._Remuneracao123, QuotaFinal)

                    Case UtilVencimentosService.GetFF242(Ano)
                        Remuneracao = Beneficiario.Remuneracao_242
                        QuotaFinal = Beneficiario.Quota_242
                        Contribuicao = Beneficiario.Contribuicao_242
                        FF_ = UtilVencimentosService.GetFF242(Ano)
                        Desconto = If(Beneficiario.Codigo_Situacao = "81", Beneficiario.Remuneracao_242, QuotaFinal)
                End Select

                ' Lines with Codigo_Situacao "00" are listed but add nothing to either total.
                If Beneficiario.Codigo_Situacao <> "00" Then

                    TotalEP += Contribuicao
                    TotalDesconto += Desconto

                End If

                ' Every row gets 0 in TotalEP and TotalDesconto here. Only the first row is filled
                ' after the loop.
                Dt.Rows.Add(Beneficiario.Numero_CGA, Beneficiario.Nome_Beneficiario, Beneficiario.Codigo_Situacao, Beneficiario.Data_Efeito, FF_, Remuneracao, QuotaFinal,
                            Contribuicao, 0, Beneficiario.Numero_Dias, 0)


            Next

            Dt.AcceptChanges()

            ' The grand totals are kept in row 0 only, passed through UtilService.Arredonda with
            ' 2. An empty file leaves the table empty and the totals unwritten.
            If Dt.Rows.Count <> 0 Then
                Dt.Rows(0)("TotalEP") = UtilService.Arredonda(TotalEP, 2)
                Dt.Rows(0)("TotalDesconto") = UtilService.Arredonda(TotalDesconto, 2)
            End If


            Return Dt

        End Function


        ''' <summary>
        ''' Imprimir Mapa 041 ASSOCIAÇÕES
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        Public Function ImprimirMapa041(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDDesconto As Integer,
                                        ByVal TipoDesconto As Integer) As DataTable

            ' Produces one row per payslip that carries a nonzero value for the given discount.
            Dim Dt As New DataTable
            Dim DescontosService As New DescontosService


            Dt.Columns.Add("NumSocio", GetType(String))
            Dt.Columns.Add("Nome", GetType(String))
            Dt.Columns.Add("RendasCasas", GetType(Double))
            Dt.Columns.Add("Joias", GetType(Double))
            Dt.Columns.Add("Quotas", GetType(Double))
            Dt.Columns.Add("Total", GetType(Double))
            Dt.Columns.Add("Observacoes", GetType(String))
            Dt.AcceptChanges()


            ' The query filters on IDDesconto and excludes zero values, so rows with Valor 0 never
            ' reach the loop.
            Dim VencimentosDS As DataSet =
                DB.Select(
                    Vencimento.Columns.Fk_Pessoal,
                    Vencimento.Columns.Nome,
                    VencimentosDesconto.Columns.Valor
                ) _
                .From(Vencimento.Schema) _
                .InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(Vencimento.Columns.Ano).IsEqualTo(Ano) _
                .And(Vencimento.Columns.Mes).IsEqualTo(Mes) _
                .And(VencimentosDesconto.Columns.Fk_Desconto).IsEqualTo(IDDesconto) _
                .And(VencimentosDesconto.Columns.Valor).IsNotEqualTo(0) _
                .OrderAsc(Vencimento.Columns.Nome) _
                .ExecuteDataSet()

            For Each Row As DataRow In VencimentosDS.Tables(0).Rows
                Dim IDPessoal As Integer = 0
                Dim Nome As String = ""
                Dim Val As Double = 0

                ' Null fields fall back to 0 or an empty string. A null name then drops the row
                ' below, while a null person id still reaches DaNumeroDescontoPessoal as 0.
                If Row(Vencimento.Columns.Fk_Pessoal) IsNot DBNull.Value Then IDPessoal = CInt(Row(Vencimento.Columns.Fk_Pessoal))
                If Row(Vencimento.Columns.Nome) IsNot DBNull.Value Then Nome = CStr(Row(Vencimento.Columns.Nome))
                If Row(VencimentosDesconto.Columns.Valor) IsNot DBNull.Value Then Val = CDbl(Row(VencimentosDesconto.Columns.Valor))


                ' TipoDesconto is used only here, to choose which number is looked up for the
                ' NumSocio column. IDDesconto alone selects the amounts.
                Dim NumDesconto As String = DescontosService.DaNumeroDescontoPessoal(IDPessoal, TipoDesconto)

                ' The single amount fills both Quotas and Total. RendasCasas and Joias are always
                ' 0, and Observacoes is empty.
                If Nome <> "" Then Dt.Rows.Add(NumDesconto, Nome, 0, 0, Val, Val, "")

            Next

            ' Marks the added rows Unchanged before the table is returned.
            Dt.AcceptChanges()

            Return Dt

        End Function

    End Class
End Namespace
