' Validates one school's pay data for a given year and month by running aggregated SQL through
' MilaLia.Core.SQL.Q on the Pessoal connection and turning result rows into DTOValidadorDadosFunc
' entries. One check compares each person's IRS-taxable pay with the income recorded in the IRS
' file. Another compares type-12 deductions with signed social security lines. The last two flag
' social security lines that repeat, or that carry a remuneration with no deduction. The methods
' share no state: each builds its own query and list, so they can be called in any order. Every
' entry carries the lowest pay-record key of its group, the person key, process number, name, a
' flag set when Docente is 'S', three zeros and a short text.
#Region "Imports"

Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_

#End Region

Namespace Pessoal

    Partial Public Class ValidadorVencService

#Region "Private Methods"

    ''' <summary>
    ''' Builds per-person taxable totals from the pay records and per-person income totals from the
    ''' IRS file, then matches them in memory by person key. Only persons with a pay-side row are
    ''' visited, so someone present only in the IRS file is never reported.
    ''' </summary>
    Private Function Check_DiferencasTributavelIRSVencimentoFicheiro(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim uTil As New UtilService

        Dim str As String
        ' Grouping by person merges all of that person's pay records for the month, and MIN keeps
        ' one representative key: with records 40 and 41 the entry points at 40. TotalTributavel
        ' adds five separate column sums, for example 1000 + 200 + 0 + 0 + 50 = 1250. In SQL, if
        ' any one of those sums is NULL because every value in that column is null, the whole
        ' total is NULL.
        str = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        str = str & "SUM(" & DALPESSOAL.VencimentosDescontosIR.ValorTributavelCorrenteAnoColumn.QualifiedName & ") + SUM(" & DALPESSOAL.VencimentosDescontosIR.TributavelSubFeriasColumn.QualifiedName & ") + SUM(" & DALPESSOAL.VencimentosDescontosIR.TributavelSubNatalColumn.QualifiedName & ") + SUM(" & DALPESSOAL.VencimentosDescontosIR.TributavelRescicaoColumn.QualifiedName & ") + SUM(" & DALPESSOAL.VencimentosDescontosIR.TributavelTrabSuplementarColumn.QualifiedName & ") AS TotalTributavel "
        str = str & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.VencimentosDescontosIR & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosIR & "." & DALPESSOAL.VencimentosDescontosIR.Columns.Fk_Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        str = str & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) "
        str = str & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente
        Dim dtVenc As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' Sums RendimentosAno per person over the IRS file rows for the school, year and month.
        ' Only rows of income types A, A3, A4 and A5 are included, so rows of other types never
        ' reach the comparison.
        str = "SELECT " & DALPESSOAL.FicheiroIRSValore.Fk_PessoalColumn.QualifiedName & ", SUM(" & DALPESSOAL.FicheiroIRSValore.RendimentosAnoColumn.QualifiedName & ") AS Total "
        str = str & "FROM " & DALPESSOAL.Tables.FicheiroIRSValore & " INNER JOIN " & DALPESSOAL.Tables.FicheiroIR & " ON " & DALPESSOAL.FicheiroIRSValore.Fk_FicheiroIRSColumn.QualifiedName & " = " & DALPESSOAL.FicheiroIR.Pk_FicheiroIRSColumn.QualifiedName & " "
        str = str & "WHERE (" & DALPESSOAL.FicheiroIR.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & ") AND (" & DALPESSOAL.FicheiroIR.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.FicheiroIR.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.FicheiroIRSValore.TipoRendimentoColumn.QualifiedName & " IN ('A', 'A3', 'A4', 'A5')) "
        str = str & "GROUP BY " & DALPESSOAL.FicheiroIRSValore.Fk_PessoalColumn.QualifiedName & " "
        Dim dtRet As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' Each row is one person with their combined taxable amount across all pay records of the
        ' month.
        For Each row As DataRow In dtVenc.Rows

            Dim checkDif As Boolean = False

            Dim PkVenc As Integer = row.Try("Pk_Vencimento", 0)
            Dim pkPessoal As Integer = row.Try("Pk_Pessoal", 0)
            Dim numProc As Integer = row.Try("Numproc", 0)
            Dim NomeFunc As String = row.Try(Of String)("Nome", "")

            ' A null Docente leaves the flag False. Trim makes a padded value such as "S " still
            ' count.
            If row("Docente") IsNot DBNull.Value Then
                If Trim(row("Docente")) = "S" Then
                    checkDif = True
                End If
            End If

            Dim ValorTributavelVenc As Double = row.Try(Of Double)("TotalTributavel", 0.0)


            ' dtRet is grouped by Fk_Pessoal, so this filter returns at most one row.
            Dim rows() As DataRow = dtRet.Select("FK_Pessoal = " & pkPessoal & "")

            ' Stays 0 when the person has no qualifying IRS file rows, so any non-zero taxable pay
            ' for that person is flagged.
            Dim ValorFicheiroIRS As Double = 0


            If rows.Count <> 0 Then
                ValorFicheiroIRS = uTil.TryGetValue(Of Double)(rows(0)("Total"), 0.0)
            End If


            ' Both sides are rounded to cents before comparing, so floating-point residue from the
            ' sums is ignored. For example, 1250.004 against 1250.00 passes, while 1250.01 against
            ' 1250.00 is flagged. The message embeds both rounded values, formatted by the current
            ' culture through string concatenation.
            If Math.Round(ValorTributavelVenc, 2) <> Math.Round(ValorFicheiroIRS, 2) Then
                lista.Add(New DTOValidadorDadosFunc(PkVenc, pkPessoal, numProc, NomeFunc, checkDif, 0, 0, 0, "Valor Venc.: " & Math.Round(ValorTributavelVenc, 2) & " ; Valor Ficheiro: " & Math.Round(ValorFicheiroIRS, 2) & ""))
                Continue For
            End If

        Next


        Return lista
    End Function

    ''' <summary>
    ''' Produces one row per person and funding source and flags the row when the rounded type-12
    ''' deduction total differs from the signed social security total. Both totals are rounded to
    ''' two decimals in SQL.
    ''' </summary>
    Private Function Check_DiferencasSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim uTil As New UtilService

        Dim str As String
        ' Joining deduction lines and social security lines on the same pay record pairs every
        ' line of one with every line of the other, so TotalDesconto is taken from a subquery over
        ' the person's type-12 lines under the same funding source, each line counted once. Social
        ' security lines with SinalDias '-' are subtracted, so a 30.00 line and a '-' line of 5.00
        ' give 25.00.
        str = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", (SELECT ROUND(SUM(vd." & DALPESSOAL.VencimentosDesconto.Columns.Valor & "), 2) FROM " & DALPESSOAL.Tables.VencimentosDesconto & " vd INNER JOIN " & DALPESSOAL.Tables.Vencimento & " v ON vd." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = v." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN " & DALPESSOAL.Tables.Desconto & " d ON vd." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = d." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " WHERE (v." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ") AND ((v." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ") OR (v." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " IS NULL AND " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " IS NULL)) AND (v." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (v." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (v." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (d." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 12) AND EXISTS (SELECT 1 FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " s WHERE s." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " = v." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ")) AS TotalDesconto, ROUND(SUM(CASE WHEN (" & DALPESSOAL.VencimentosDescontosSegSocial.Columns.SinalDias & " = '-') THEN -1 * " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorDesconto & " ELSE " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorDesconto & " END), 2) AS Totalss, " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "
        ' The outer join chain needs at least one type-12 deduction line and at least one social
        ' security line on the same pay record. A person with social security lines but no type-12
        ' deduction that month produces no row and is not checked.
        str = str & "FROM " & DALPESSOAL.Tables.VencimentosDesconto & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Vencimento & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "
        ' Both the outer WHERE and the subquery filter on school, year, month and type 12. This
        ' keeps the two totals over the same population of pay records.
        str = str & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " =@Mes) AND (" & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " = 12) "
        ' Grouping on FonteFinanciamento means a person paid from two funding sources gets two
        ' rows, and may appear twice in the result with different texts.
        str = str & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento

        Dim dtVenc As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        For Each row As DataRow In dtVenc.Rows

            Dim ValorTotalDescontos As Double = 0
            Dim ValorTotalSS As Double = 0
            Dim PkVenc As Integer = 0
            Dim pkPessoal As Integer = 0
            Dim numProc As Integer = 0
            Dim NomeFunc As String = ""
            Dim checkDif As Boolean = False
            Dim fonteFin As String = ""

            ' The subquery yields NULL when none of the person's records qualify. The total then
            ' stays 0 and is compared as such.
            If row("TotalDesconto") IsNot DBNull.Value Then
                ValorTotalDescontos = row("TotalDesconto")
            End If

            If row("Totalss") IsNot DBNull.Value Then
                ' DataRow column lookup is case-insensitive, so "TotalSS" reads the Totalss alias.
                ValorTotalSS = row("TotalSS")
            End If

            ' The assignments rely on implicit conversion of the boxed column values. A
            ' non-numeric value would throw here rather than be skipped.
            If row("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = row("Pk_Vencimento")
            End If

            If row("Pk_Pessoal") IsNot DBNull.Value Then
                pkPessoal = row("Pk_Pessoal")
            End If


            If row("Numproc") IsNot DBNull.Value Then
                numProc = row("Numproc")
            End If

            If row("Nome") IsNot DBNull.Value Then
                NomeFunc = row("Nome")
            End If

            ' The text becomes "FF " followed by the source value. A null source leaves it empty,
            ' which is also the text shown for records with no funding source.
            If row("FonteFinanciamento") IsNot DBNull.Value Then
                fonteFin = "FF " & row("FonteFinanciamento")
            End If

            If row("Docente") IsNot DBNull.Value Then
                If Trim(row("Docente")) = "S" Then
                    checkDif = True
                End If
            End If

            ' Exact equality is used because both values were already rounded to two decimals by
            ' SQL ROUND. For example, 25.00 against 25.00 passes, and 25.00 against 24.99 is
            ' flagged.
            If ValorTotalDescontos <> ValorTotalSS Then
                lista.Add(New DTOValidadorDadosFunc(PkVenc, pkPessoal, numProc, NomeFunc, checkDif, 0, 0, 0, fonteFin))
                Continue For
            End If

        Next


        Return lista
    End Function

    ''' <summary>
    ''' Finds persons whose social security lines for the school, year and month repeat the same
    ''' reference month, day count, day sign, remuneration type and ValorAbono. It returns one entry
    ''' per repeated set.
    ''' </summary>
    Private Function Check_RegistosSSDuplicados(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim uTil As New UtilService

        Dim str As String
        ' MIN picks the lowest pay-record key among the duplicated lines so the entry can point at
        ' a record. The duplicates may belong to the same record or to different ones.
        str = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "
        str = str & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        str = str & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) "
        ' The grouping key includes the social security line fields, so each group holds lines
        ' that are identical in those fields. A person with two distinct repeated sets yields two
        ' rows and two entries.
        str = str & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", "
        str = str & DALPESSOAL.VencimentosDescontosSegSocial.Columns.AnoMesReferencia & ", " & DALPESSOAL.VencimentosDescontosSegSocial.Columns.NumeroDias & ", " & DALPESSOAL.VencimentosDescontosSegSocial.Columns.SinalDias & ", " & DALPESSOAL.VencimentosDescontosSegSocial.Columns.TipoRemuneracao & ", " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorAbono & " "
        ' COUNT on AnoMesReferencia skips nulls in SQL. Identical lines whose reference month is
        ' null therefore never reach a count above 1 and are not reported. For example, two lines
        ' both with the same reference month, 30 days, sign '+', the same type and the same
        ' ValorAbono give a count of 2 and are reported.
        str = str & "HAVING (COUNT(" & DALPESSOAL.VencimentosDescontosSegSocial.Columns.AnoMesReferencia & ") > 1)"

        Dim dtVenc As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' The HAVING clause already did the filtering, so every returned row becomes an entry
        ' without further tests.
        For Each row As DataRow In dtVenc.Rows

            Dim PkVenc As Integer = 0
            Dim pkPessoal As Integer = 0
            Dim numProc As Integer = 0
            Dim NomeFunc As String = ""
            Dim checkDif As Boolean = False
            Dim fonteFin As String = ""

            If row("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = row("Pk_Vencimento")
            End If

            If row("Pk_Pessoal") IsNot DBNull.Value Then
                pkPessoal = row("Pk_Pessoal")
            End If


            If row("Numproc") IsNot DBNull.Value Then
                numProc = row("Numproc")
            End If

            If row("Nome") IsNot DBNull.Value Then
                NomeFunc = row("Nome")
            End If

            If row("FonteFinanciamento") IsNot DBNull.Value Then
                fonteFin = "FF " & row("FonteFinanciamento")
            End If

            If row("Docente") IsNot DBNull.Value Then
                If Trim(row("Docente")) = "S" Then
                    checkDif = True
                End If
            End If

            ' The text carries only the funding source. Which fields repeated is not shown in the
            ' entry.
            lista.Add(New DTOValidadorDadosFunc(PkVenc, pkPessoal, numProc, NomeFunc, checkDif, 0, 0, 0, fonteFin))
            Continue For

        Next


        Return lista
    End Function

    ''' <summary>
    ''' Flags persons and funding sources that have at least one social security line with a
    ''' non-zero ValorAbono but a ValorDesconto of exactly 0 in the school, year and month.
    ''' </summary>
    Private Function Check_RegistosSSComRemuneracaoSemDesconto(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim uTil As New UtilService

        Dim str As String
        str = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "
        str = str & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " INNER JOIN "
        str = str & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' In SQL a comparison with NULL is not true. Lines whose ValorAbono or ValorDesconto is
        ' null are therefore excluded by both conditions and never flagged.
        str = str & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorAbono & " <> 0) AND (" & DALPESSOAL.Tables.VencimentosDescontosSegSocial & "." & DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorDesconto & " = 0) "
        ' Several qualifying lines for the same person and funding source collapse into one row,
        ' and so into one entry.
        str = str & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "

        Dim dtVenc As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' Every row returned by the query is reported, because the query itself applies the test.
        For Each row As DataRow In dtVenc.Rows

            Dim PkVenc As Integer = 0
            Dim pkPessoal As Integer = 0
            Dim numProc As Integer = 0
            Dim NomeFunc As String = ""
            Dim checkDif As Boolean = False
            Dim fonteFin As String = ""

            If row("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = row("Pk_Vencimento")
            End If

            If row("Pk_Pessoal") IsNot DBNull.Value Then
                pkPessoal = row("Pk_Pessoal")
            End If


            If row("Numproc") IsNot DBNull.Value Then
                numProc = row("Numproc")
            End If

            If row("Nome") IsNot DBNull.Value Then
                NomeFunc = row("Nome")
            End If

            If row("FonteFinanciamento") IsNot DBNull.Value Then
                fonteFin = "FF " & row("FonteFinanciamento")
            End If

            If row("Docente") IsNot DBNull.Value Then
                If Trim(row("Docente")) = "S" Then
                    checkDif = True
                End If
            End If

            ' The amounts are not included. Only the funding source text tells the user which
            ' group of lines was flagged.
            lista.Add(New DTOValidadorDadosFunc(PkVenc, pkPessoal, numProc, NomeFunc, checkDif, 0, 0, 0, fonteFin))

        Next


        Return lista
    End Function

#End Region

    End Class

End Namespace
