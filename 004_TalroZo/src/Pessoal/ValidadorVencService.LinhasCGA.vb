' Two validation checks for one school, year and month return lists of DTOValidadorDadosFunc
' entries that flag payslips with problems in their CGA discount lines. Both build SQL text from
' the DALPESSOAL table and column names and run it through Core.SQL.Q with the school, year and
' month as parameters. Each result row becomes an entry with the payslip key, person key, process
' number, name and a teacher flag that is set when Docente trims to "S". The identical-lines check
' runs its passes in a fixed order, and from the second pass on a payslip already in the list is
' not added again. The 30-day check reruns a detail query for each grouped row to recount the
' days.
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core.SQL
Imports TalroZo.AppCode.Enumerados
Imports TalroZo.GLOBAL_

Namespace Pessoal

Partial Public Class ValidadorVencService

#Region "Verificar se há descontos CGA com linhas idênticas"

    ''' <summary>
    ''' Gathers three kinds of payslip into one list for the school, year and month: payslips whose
    ''' CGA discount lines repeat, payslips whose code-32 lines repeat, and payslips whose code-32
    ''' remuneration total differs from the type 3 allowance total. Entries from the first two
    ''' passes carry an empty message; entries from the third carry the code-32 text.
    ''' </summary>
    Private Function Check_DescontosCGALinhasIdenticas(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim Resultado As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim _UTILServices As New UtilService

        ' Groups CGA lines by person and by payslip, situation code, movement code and effective
        ' date. A group passes HAVING only when it holds at least two lines with non-null values
        ' in those columns, which is what marks them as identical. Because the payslip key is in
        ' the GROUP BY, MIN(Pk_Vencimento) is just that payslip's key. Example: two lines on
        ' payslip 500 with situation 7, movement 0 and the same date give one row for payslip 500.
        Dim QueryString As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        QueryString &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.VencimentosDescontosCGA & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        QueryString &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) "
        QueryString &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & " "
        QueryString &= "HAVING (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ") > 1) AND (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & ") > 1) AND (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & ") > 1) AND (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") > 1) "

        ' The values are bound as @IDEscola, @Ano and @Mes rather than joined into the text; only
        ' table and column names are concatenated.
        Dim dtResult = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

        ' Every row is added without looking at the list, so a payslip with two separate groups of
        ' identical lines yields two entries.
        For Each drListagem As DataRow In dtResult.Rows
            Dim PKVencimento As Integer = 0
            Dim PKPessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim bDocente As Boolean = False

            ' Each field falls back to 0, an empty string or False when its column is DBNull. The
            ' alias PK_Vencimento is found as Pk_Vencimento because DataTable column lookup by
            ' name falls back to a case-insensitive match.
            If drListagem("Pk_Vencimento") IsNot DBNull.Value Then PKVencimento = CType(drListagem("Pk_Vencimento"), Integer)
            If drListagem("Pk_Pessoal") IsNot DBNull.Value Then PKPessoal = CType(drListagem("Pk_Pessoal"), Integer)
            If drListagem("Numproc") IsNot DBNull.Value Then Numproc = CType(drListagem("Numproc"), Integer)
            If drListagem("Nome") IsNot DBNull.Value Then Nome = CType(drListagem("Nome"), String)
            If drListagem("Docente") IsNot DBNull.Value Then
                ' Only a value that is exactly "S" after trimming sets the teacher flag; "s" or
                ' "N" leave it False.
                If Trim(CType(drListagem("Docente"), String)) = "S" Then bDocente = True
            End If

            Resultado.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PKVencimento, PKPessoal, Numproc, Nome, bDocente, 0, 0, 0, ""))
        Next

        'Pessoal CGA
        QueryString = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        QueryString &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.VencimentosDescontosCGA & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' The second pass keeps only situation code '32' and movement codes other than 9, and it
        ' drops the movement code from the GROUP BY. As a result, two code-32 lines on one payslip
        ' with the same date count as a repeat even when their movement codes differ, for example
        ' 0 and 1.
        QueryString &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " <> 9) AND (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '32') "
        QueryString &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & " "
        QueryString &= "HAVING (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ") > 1) AND (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & ") > 1) AND (COUNT(" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") > 1) "

        dtResult = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

        For Each drListagem As DataRow In dtResult.Rows
            Dim PKVencimento As Integer = drListagem.Try("Pk_Vencimento", 0)
            ' Skips payslips that are already in the list, so a payslip caught by both queries
            ' gives a single entry.
            If Resultado.Exists(Function(o) o.PKVencimento = PKVencimento) Then Continue For

            Dim PKPessoal As Integer = drListagem.Try("Pk_Pessoal", 0)
            Dim Numproc As Integer = drListagem.Try("Numproc", 0)
            Dim Nome As String = drListagem.Try("Nome", "")
            Dim bDocente As Boolean = False

            If Trim(drListagem.Try("Docente", "")) = "S" Then bDocente = True

            Resultado.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PKVencimento, PKPessoal, Numproc, Nome, bDocente, 0, 0, 0, ""))
        Next

        'Remuneracao Cod.32
        QueryString = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        ' The code-32 remuneration is summed per person only, so MIN(Pk_Vencimento) is the lowest
        ' payslip key that person has in the month.
        QueryString &= "SUM(VencimentosDescontosCGA.Remuneracao) AS TotalCGA "
        QueryString &= "FROM  Vencimentos INNER JOIN "
        QueryString &= "VencimentosDescontosCGA ON Vencimentos.PK_Vencimento = VencimentosDescontosCGA.FK_Vencimento INNER JOIN "
        QueryString &= "CodigosSituacaoCGA ON VencimentosDescontosCGA.FK_CodigoSituacaoCGA = CodigosSituacaoCGA.PK_CodigoSituacaoCGA INNER JOIN "
        QueryString &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        QueryString &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '32') "
        ' Only code-32 lines whose effective date falls in the same year as the payslip enter the
        ' total. The allowance query below has no such date filter.
        QueryString &= " AND (YEAR(" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") = @Ano) "
        QueryString &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

        Dim dtResultCGA = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

        'Remuneracao Abonos (TipoAbono 3)
        QueryString = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        ' Totals the type 3 allowance values per person for the same school, year and month. It is
        ' grouped like the code-32 query so its rows can be matched against it per person.
        QueryString &= "SUM(VencimentosAbonos.Valor) AS TotalAbono "
        QueryString &= "FROM  VencimentosAbonos INNER JOIN "
        QueryString &= "Vencimentos ON VencimentosAbonos.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
        ' Allowances are kept only when their rubric in TabelaRubricas has TipoAbono 3; the join
        ' on FK_Abono is what brings that type in.
        QueryString &= "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica INNER JOIN "
        QueryString &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        QueryString &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (TabelaRubricas.TipoAbono = 3) "
        QueryString &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

        Dim dtResultAbono = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

        ' The comparison is driven by the code-32 rows, so a person who has type 3 allowances but
        ' no code-32 line is not checked here.
        For Each drCGA As DataRow In dtResultCGA.Rows
            Dim PKVencimento As Integer = drCGA.Try("Pk_Vencimento", 0)
            ' A payslip already flagged by the earlier passes is not checked again.
            If Resultado.Exists(Function(o) o.PKVencimento = PKVencimento) Then Continue For

            ' Both totals go through UtilService.Arredonda with 2 before the exact <> comparison
            ' below.
            Dim TotalRemuneracaoCGA = UtilService.Arredonda(drCGA.Try(Of Double)("TotalCGA", 0), 2)
            ' This stays 0 when the person has no allowance row, so any nonzero code-32 total is
            ' then flagged. For example, a TotalCGA of 812.40 with no allowance gives 812.40 <> 0.
            Dim TotalRemuneracaoAbonoCGA As Double = 0.0
            ' Pairs the code-32 total with the allowance total through the person key, which both
            ' queries group by. The key is an Integer, so the filter text is a plain number.
            ' DataTable.Select returns an empty array when nothing matches.
            Dim dr As DataRow() = dtResultAbono.Select("Pk_Pessoal = " & drCGA.Try("Pk_Pessoal", 0) & "")

            If dr IsNot Nothing AndAlso dr.Count > 0 Then
                ' The allowance query groups by the person key, so at most one row matches and the
                ' first row is taken.
                TotalRemuneracaoAbonoCGA = UtilService.Arredonda(dr(0).Try(Of Double)("TotalAbono", 0), 2)
            End If

            ' Example: a code-32 total of 1000.00 against an allowance total of 950.00 differs, so
            ' that person's lowest payslip is reported with the code-32 message. Equal totals add
            ' nothing.
            If TotalRemuneracaoCGA <> TotalRemuneracaoAbonoCGA Then
                'Incorrect
                Dim PKPessoal As Integer = drCGA.Try("Pk_Pessoal", 0)
                Dim Numproc As Integer = drCGA.Try("Numproc", 0)
                Dim Nome As String = drCGA.Try("Nome", "")
                Dim bDocente As Boolean = False

                If Trim(drCGA.Try("Docente", "")) = "S" Then bDocente = True

                Resultado.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PKVencimento, PKPessoal, Numproc, Nome, bDocente, 0, 0, 0, "Remuneração incorreta do código 32"))
            End If
        Next

        ' Entries come back in pass order: identical lines first, then code-32 repeats, then
        ' remuneration mismatches.
        Return Resultado
    End Function
#End Region

#Region "Verificar se os documentos do CGA têm mais de 30 dias"

    ''' <summary>
    ''' Flags payslips whose CGA lines add up to more than 30 days, counting lines with situation
    ''' code '01' or '61', movement code 0 and an effective date inside the given year and month. A
    ''' grouped query finds the candidates, then a per-payslip query recounts the days before an
    ''' entry is added.
    ''' </summary>
    Private Function Check_DescontosCGAComMaisDe30Dias(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim Resultado As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim _UTILServices As New UtilService

        Dim QueryString As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        QueryString &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.VencimentosDescontosCGA & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        QueryString &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' The year and month filters apply twice: to the payslip's own Ano and Mes, and to the
        ' year and month of DataEfeito. A line dated in another month is therefore not counted,
        ' even on this month's payslip.
        QueryString &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Codigo & " IN ('01', '61')) "
        QueryString &= "AND (" & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.CodigoMovimento & " = 0) AND (year(" & DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito & ") = @Ano) AND (MONTH(" & DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito & ") = @Mes) "
        ' Grouping also by FonteFinanciamento gives one candidate row per person and funding
        ' source. HAVING keeps the groups whose NumeroDias sum exceeds 30 across all payslips in
        ' the group.
        QueryString &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "
        QueryString &= "HAVING (SUM(" & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.NumeroDias & ") > 30)  "

        Dim dtResult = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

        For Each drListagem As DataRow In dtResult.Rows
            Dim PKVencimento As Integer = 0
            Dim PKPessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim bDocente As Boolean = False

            If drListagem("Pk_Vencimento") IsNot DBNull.Value Then PKVencimento = CType(drListagem("Pk_Vencimento"), Integer)
            If drListagem("Pk_Pessoal") IsNot DBNull.Value Then PKPessoal = CType(drListagem("Pk_Pessoal"), Integer)
            If drListagem("Numproc") IsNot DBNull.Value Then Numproc = CType(drListagem("Numproc"), Integer)
            If drListagem("Nome") IsNot DBNull.Value Then Nome = CType(drListagem("Nome"), String)
            If drListagem("Docente") IsNot DBNull.Value Then
                If Trim(CType(drListagem("Docente"), String)) = "S" Then bDocente = True
            End If

            ' Days are recounted for MIN(Pk_Vencimento) alone, not for the whole group. Example: a
            ' person with 20 days on payslip 10 and 15 on payslip 11 under one funding source
            ' passes HAVING with 35. The recount for payslip 10 gives 20, so nothing is added.
            Dim iDias As Double = 0

            QueryString = "SELECT " & DALPESSOAL.VencimentosDescontosCGA.Columns.NumeroDias & ", " & DALPESSOAL.VencimentosDescontosCGA.Columns.CodigoMovimento & " "
            QueryString &= "FROM " & DALPESSOAL.Tables.VencimentosDescontosCGA & " INNER JOIN "
            QueryString &= DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " "
            ' Uses the same situation code, movement code and date filters as the grouped query,
            ' now narrowed to one payslip by @PKVencimento.
            QueryString &= "WHERE (" & DALPESSOAL.VencimentosDescontosCGA.Columns.Fk_Vencimento & " = @PKVencimento) AND (" & DALPESSOAL.Tables.CodigosSituacaoCGA & "." & DALPESSOAL.CodigosSituacaoCGA.Columns.Codigo & " IN ('01', '61')) "
            QueryString &= "AND (" & DALPESSOAL.Tables.VencimentosDescontosCGA & "." & DALPESSOAL.VencimentosDescontosCGA.Columns.CodigoMovimento & " = 0) AND (year(" & DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito & ") = @Ano) AND (MONTH(" & DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito & ") = @Mes) "

            Dim dtResult2 = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, Core.SQL.Parameter(Of Integer)("PKVencimento", PKVencimento), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("Mes", Mes))

            For Each drListagem2 As DataRow In dtResult2.Rows
                ' TryGetValue gets "" or 0.0 as the typed fallback. The movement code is compared
                ' as text, so a line whose code reads "9" subtracts its days and every other line
                ' adds them.
                Dim CodigoMovimento = _UTILServices.TryGetValue(drListagem2("CodigoMovimento"), "")
                Dim NumeroDias = _UTILServices.TryGetValue(drListagem2("NumeroDias"), 0.0)
                If CodigoMovimento = "9" Then
                    iDias = iDias - NumeroDias
                Else
                    iDias = iDias + NumeroDias
                End If
            Next

            ' Only a recount strictly above 30 is reported; a total of exactly 30 days adds
            ' nothing.
            If iDias > 30 Then
                Resultado.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PKVencimento, PKPessoal, Numproc, Nome, bDocente, 0, 0, 0, ""))
            End If
        Next

        Return Resultado
    End Function
#End Region

End Class

End Namespace
