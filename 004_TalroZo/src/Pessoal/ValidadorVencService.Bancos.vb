' Three private validation checks for one school, year and month, each of which reads payroll data
' grouped per employee and returns a list of DTOValidadorDadosFunc entries for the employees that
' fail. The first check compares summed IRSSupl withholding on payslips with the lines of the IRS
' file that IRSService builds. The second compares payslip totals of abonos, descontos and amount
' to receive with the sums in the bank file tables. The third lists employees whose monthly sums
' are negative. Each check builds its SQL from the Tables and Columns name constants, binds
' @IDEscola, @Ano and @Mes, and runs the query through MilaLia.Core.SQL.Q on the Pessoal
' connection. A trimmed Docente value of "S" sets the boolean passed to each entry.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports System.Data
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Consts
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports TalroZo.GLOBAL_
Namespace Pessoal
Partial Public Class ValidadorVencService

#Region "CHECKS"


    ''' <summary>
    ''' Payslips are grouped per employee, so an employee with several payslips in the month gets
    ''' one row, and MIN picks the lowest Pk_Vencimento as the key to report. The IRSSupl rows are
    ''' joined through every discount row of TipoDesconto 555, so their columns are summed once for
    ''' each such discount row of the payslip.
    ''' </summary>
    Private Function Check_DiferencasTotalIRSS_TotalFicheiroIRSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim lerroAtivo As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim _UtilService As New UtilService
        Dim _IRSService As New IRSService

        ' DescontoCorrenteAno adds four IRSSupl columns inside one SUM. Pensoes is summed in its
        ' own column and is not part of the comparison below.
        Dim sQl As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", SUM(" & VencimentosDesconto.Columns.Valor & ") AS TotalDesconto , SUM(" & VencimentosDescontosIRSSupl.Columns.ValorDesconto + " + " & VencimentosDescontosIRSSupl.Columns.AcertoRetroativos & " + " & VencimentosDescontosIRSSupl.Columns.ValorDescontoFerias & " + " & VencimentosDescontosIRSSupl.Columns.ValorDescontoNatal & " ) AS DescontoCorrenteAno, SUM(" & VencimentosDescontosIRSSupl.Columns.ValorDescontoAnosAnteriores & ") AS DescontoAnosAnteriores, SUM(" & VencimentosDescontosIRSSupl.Columns.ValorDescontoPensoes & ") AS DescontoPensoes  "
        sQl &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        sQl &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        sQl &= Tables.VencimentosDescontosIRSSupl & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosIRSSupl & "." & VencimentosDescontosIRSSupl.Columns.Fk_Vencimento & " INNER JOIN "
        sQl &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        sQl &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
        sQl &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 555) "
        sQl &= "GROUP BY  " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente


        ' The three values are passed as named parameters that match the @ placeholders in the
        ' WHERE clause, not concatenated into the text.
        Dim drTotal As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sQl, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' The IRS file for the period is loaded once, before the loop, and every employee is then
        ' matched against its FicheiroIRS_Linhas in memory.
        Dim dtoFicheiroIRS As DTOFicheiroIRS = _IRSService.DaFicheiroIRS(IDEscola, Ano, Mes, True, "", False)

        For Each drTot As DataRow In drTotal.Rows


            Dim diferenca As Boolean = False
            ' Try returns 0 for a missing or null column, so a null sum counts as zero. For
            ' example, a current-year total of 40.10 and a prior-years total of 5.00 give a
            ' payslip total of 45.10.
            Dim valorTotal As Double = drTot.Try(Of Double)("DescontoCorrenteAno", 0) + drTot.Try(Of Double)("DescontoAnosAnteriores", 0)
            Dim Pk_Vencimento As Integer = drTot.Try(Of Integer)("Pk_Vencimento", 0)
            Dim Pk_Pessoal As Integer = drTot.Try(Of Integer)("Pk_Pessoal", 0)
            Dim Numproc As Integer = drTot.Try(Of Integer)("Numproc", 0)
            Dim Nome As String = drTot.Try(Of String)("Nome", "")
            ' A null Docente leaves the flag False. A value such as "S " is trimmed to "S" before
            ' the comparison.
            If Not drTot("Docente") Is DBNull.Value Then
                If (Trim(drTot("Docente")) = "S") Then
                    diferenca = True
                End If
            End If

            Dim total As Double = 0
            ' File lines are matched on the employee's key and summed. With no match the file
            ' total stays 0, so any nonzero withholding is reported.
            If dtoFicheiroIRS.FicheiroIRS_Linhas.Exists(Function(x) x.FK_Pessoal = Pk_Pessoal) Then
                total = dtoFicheiroIRS.FicheiroIRS_Linhas.Where(Function(x) x.FK_Pessoal = Pk_Pessoal).Sum(Function(x) x.Desconto_IRSSuplementar)
            End If

            ' Both sides are rounded to 2 decimals before they are compared, so a file total of
            ' 45.1 and a payslip total of 45.104 both become 45.10 and add no entry. A mismatch is
            ' reported with zero numeric values, and its message shows both amounts in euros.
            If Not _UtilService.Arredonda(total, 2) = _UtilService.Arredonda(valorTotal, 2) Then
                lerroAtivo.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, diferenca, 0, 0, 0, "Vencimento: " & valorTotal & "€; Ficheiro: " & total & "€"))
            End If
        Next


        ' The list is empty when the query returns no rows or every employee matches the file.
        Return lerroAtivo
    End Function

    ''' <summary>
    ''' Two grouped queries are run, one over payslips and one over the bank file values. Each
    ''' payslip row is then paired with the bank rows that share its employee key. An employee who
    ''' has no bank row is never compared, so that employee adds no entry.
    ''' </summary>
    Private Function Check_DiferencasBancos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim lerroAtivo As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim _UtilService As New UtilService


        ' This is the same per-employee grouping as the IRS check, but it sums the three payslip
        ' totals straight from Vencimento, with no discount join.
        Dim sQl As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", SUM(" & Vencimento.Columns.TotalAbonos & ") AS Abonos , SUM(" & Vencimento.Columns.TotalDescontos & ") AS Descontos, SUM(" & Vencimento.Columns.TotalReceber & ") AS Receber  "
        sQl &= "FROM " & Tables.Vencimento & " INNER JOIN "
        sQl &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sQl &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes)  "
        sQl &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente


        Dim drTotal As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sQl, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        ' Bank values are grouped by Fk_Pessoal together with NumeroProcesso and NomeFuncionario.
        ' If these two fields differ across the month's bank files for one employee, that employee
        ' yields several bank rows.
        sQl = "SELECT  " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.Fk_Pessoal & ", " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.NumeroProcesso & ", " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.NomeFuncionario & ", SUM(" & FicheiroBancoValore.Columns.AbonosValor & ") AS Abonos , SUM(" & FicheiroBancoValore.Columns.DescontosValor & ") AS Descontos, SUM(" & FicheiroBancoValore.Columns.ReceberValor & ") AS Receber  "
        sQl &= "FROM " & Tables.FicheiroBanco & " INNER JOIN "
        sQl &= Tables.FicheiroBancoValore & " ON " & Tables.FicheiroBanco & "." & FicheiroBanco.Columns.Pk_FicheiroBanco & " = " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.Fk_FicheiroBanco & " "
        sQl &= "WHERE (" & Tables.FicheiroBanco & "." & FicheiroBanco.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.FicheiroBanco & "." & FicheiroBanco.Columns.Ano & " = @Ano) AND (" & Tables.FicheiroBanco & "." & FicheiroBanco.Columns.Mes & " = @Mes) "
        sQl &= "GROUP BY " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.Fk_Pessoal & ", " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.NumeroProcesso & ", " & Tables.FicheiroBancoValore & "." & FicheiroBancoValore.Columns.NomeFuncionario

        ' The bank table is filtered on the same school, year and month columns of FicheiroBanco
        ' as the payslip query.
        Dim drBank As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sQl, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))

        For Each drTot As DataRow In drTotal.Rows
            Dim Abonos As Double = 0
            Dim Descontos As Double = 0
            Dim Receber As Double = 0
            Dim Pk_Vencimento As Integer = 0
            Dim Pk_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim diferenca As Boolean = False
            ' A null sum is left at 0. Every non-null sum is rounded to 2 decimals, so the later
            ' comparison works on rounded amounts only.
            If Not drTot("Abonos") Is DBNull.Value Then
                Abonos = _UtilService.Arredonda(drTot("Abonos"), 2)
            End If
            If Not drTot("Descontos") Is DBNull.Value Then
                Descontos = _UtilService.Arredonda(drTot("Descontos"), 2)
            End If
            If Not drTot("Receber") Is DBNull.Value Then
                Receber = _UtilService.Arredonda(drTot("Receber"), 2)
            End If
            If Not drTot("Pk_Vencimento") Is DBNull.Value Then
                Pk_Vencimento = drTot("Pk_Vencimento")
            End If
            If Not drTot("Pk_Pessoal") Is DBNull.Value Then
                Pk_Pessoal = drTot("Pk_Pessoal")
            End If
            If Not drTot("Numproc") Is DBNull.Value Then
                Numproc = drTot("Numproc")
            End If
            If Not drTot("Nome") Is DBNull.Value Then
                Nome = drTot("Nome")
            End If
            If Not drTot("Docente") Is DBNull.Value Then
                If (Trim(drTot("Docente")) = "S") Then
                    diferenca = True
                End If
            End If
            Dim drResult() As DataRow
            ' The DataTable filter expression is built from the integer key. When Pk_Pessoal was
            ' null, the filter uses 0.
            drResult = drBank.Select("FK_Pessoal = " & Pk_Pessoal & " ")

            ' Each bank row for the employee is compared against the full payslip totals on its
            ' own, so one employee can add more than one entry.
            For Each drBan As DataRow In drResult
                Dim AbonosFB As Double = 0
                Dim DescontosFB As Double = 0
                Dim ReceberFB As Double = 0


                If Not drBan("Abonos") Is DBNull.Value Then
                    AbonosFB = _UtilService.Arredonda(drBan("Abonos"), 2)
                End If
                If Not drBan("Descontos") Is DBNull.Value Then
                    DescontosFB = _UtilService.Arredonda(drBan("Descontos"), 2)

                End If
                If Not drBan("Receber") Is DBNull.Value Then
                    ReceberFB = _UtilService.Arredonda(drBan("Receber"), 2)
                End If
                ' A difference in any one of the three amounts adds an entry that carries the bank
                ' values. For example, a payslip Receber of 1200.00 against a bank Receber of
                ' 1199.99 reports ReceberFB as 1199.99.
                If (Abonos <> AbonosFB) Or (Descontos <> DescontosFB) Or (Receber <> ReceberFB) Then

                    lerroAtivo.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, diferenca, AbonosFB, DescontosFB, ReceberFB, ""))
                End If
            Next
        Next
        Return lerroAtivo
    End Function

    ''' <summary>
    ''' The HAVING clause selects only the negative cases in SQL, so every row the query returns is
    ''' added to the list without any further test in the loop.
    ''' </summary>
    Private Function Check_DiferencasVencimentoNegativo(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim lerroAtivo As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim _UtilService As New UtilService


        Dim sQl As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", SUM(" & Vencimento.Columns.TotalAbonos & ") AS Abonos , SUM(" & Vencimento.Columns.TotalDescontos & ") AS Descontos, SUM(" & Vencimento.Columns.TotalReceber & ") AS Receber  "
        sQl &= "FROM " & Tables.Vencimento & " INNER JOIN "
        sQl &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sQl &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes)  "
        sQl &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        ' An employee qualifies when any one of the three monthly sums is below zero. For example,
        ' a Receber sum of -100.50 is flagged even when the abonos and descontos sums are
        ' positive.
        sQl &= "HAVING ((SUM(" & Vencimento.Columns.TotalReceber & ") < 0) OR (SUM(" & Vencimento.Columns.TotalAbonos & ") < 0) OR (SUM(" & Vencimento.Columns.TotalDescontos & ") < 0)) "

        Dim drTotal As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sQl, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("Mes", Mes))


        For Each drTot As DataRow In drTotal.Rows
            Dim Abonos As Double = 0
            Dim Descontos As Double = 0
            Dim Receber As Double = 0
            Dim Pk_Vencimento As Integer = 0
            Dim Pk_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim diferenca As Boolean = False
            If Not drTot("Abonos") Is DBNull.Value Then
                Abonos = _UtilService.Arredonda(drTot("Abonos"), 2)
            End If
            If Not drTot("Descontos") Is DBNull.Value Then
                Descontos = _UtilService.Arredonda(drTot("Descontos"), 2)
            End If
            If Not drTot("Receber") Is DBNull.Value Then
                Receber = _UtilService.Arredonda(drTot("Receber"), 2)
            End If
            If Not drTot("Pk_Vencimento") Is DBNull.Value Then
                Pk_Vencimento = drTot("Pk_Vencimento")
            End If
            If Not drTot("Pk_Pessoal") Is DBNull.Value Then
                Pk_Pessoal = drTot("Pk_Pessoal")
            End If
            If Not drTot("Numproc") Is DBNull.Value Then
                Numproc = drTot("Numproc")
            End If
            If Not drTot("Nome") Is DBNull.Value Then
                Nome = drTot("Nome")
            End If
            If Not drTot("Docente") Is DBNull.Value Then
                If (Trim(drTot("Docente")) = "S") Then
                    diferenca = True
                End If
            End If

            ' The entry carries zeros for the three amounts and an empty message, so only the
            ' identifying fields and the Docente flag are reported.
            lerroAtivo.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, diferenca, 0, 0, 0, ""))

        Next
        ' The list is empty when no employee has a negative sum for the period.
        Return lerroAtivo
    End Function


#End Region

End Class
End Namespace
