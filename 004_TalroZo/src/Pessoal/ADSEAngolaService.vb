' Builds ADSE file lines for one school, year and month from salary discount rows of type 150. It
' reads those rows separately for three funding sources (FF111, FF123 and FF242), covering the
' month and its 2, 3 and 4 prefixed variants. Distinct people from the three result sets are
' visited in turn, and each person's beneficiary numbers and reimbursement percentage come from
' their PessoalDesconto rows. Each FF111 row becomes a line that also absorbs that person's unused
' FF123 and FF242 amounts; leftover FF123 and FF242 rows become lines of their own, tracked by
' lists of salary keys already used. Lines are appended to the caller's list, which is also
' returned.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports SubSonic
Imports System.Xml.Linq
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal.SubSonicHelper
Imports TalroZo.Pessoal.UtilVencimentosService

Namespace Pessoal
''' <summary>
''' Holds no fields, so each call builds its own service objects and lookup lists and calls do not
''' share state.
''' </summary>
Public Class ADSEAngolaService


    ''' <summary>
    ''' Appends to L rather than replacing it, so lines already in the list are kept and returned
    ''' with the new ones. A _FKPessoal of 0 means all people of the school, and any other value
    ''' restricts the three queries to that person. IDDescADSEF is the discount code, beside 1,
    ''' whose PessoalDesconto row supplies the main beneficiary number and percentage.
    ''' </summary>
    Public Function CalculaValoresFicheiroADSE_DescontosPT(IDEscola As Integer, Ano As Integer, Mes As Integer, _FKPessoal As Integer, _
                                                           L As List(Of DTOLinhaFicheiroADSE), IDDescADSEF As Integer) As List(Of DTOLinhaFicheiroADSE)

        Dim S As New UtilVencimentosService
        Dim SD As New DescontosService
        Dim GLOBALService As New UtilService
        Dim MesAux = Mes
        ' Months above 12 are mapped to their normal month only for DataVen; the queries, the
        ' FF123 code and the employer rate below still use the raw Mes.
        If MesAux > 12 Then
            MesAux = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
        End If
        ' DataVen is the year followed by a two-digit month: month 7 gives the year then "07", and
        ' month 11 gives the year then "11".
        Dim DataVen As String = Ano & (If(Len(CStr(MesAux)) < 2, "0", "")) & MesAux
        ' MesColecta is never changed and goes into every line as 0.
        Dim MesColecta As Integer = 0

        ' Builds the SQL IN list by prefixing text, so Mes = 5 gives "(5, 25, 35, 45)" and the
        ' month is read together with its 2, 3 and 4 prefixed processing months. Mes is an
        ' Integer, so only digits reach the SQL text.
        Dim MesesProcessamentoSALAUX As String = "(" & Mes & ""
        MesesProcessamentoSALAUX += ", 2" & Mes
        MesesProcessamentoSALAUX += ", 3" & Mes
        MesesProcessamentoSALAUX += ", 4" & Mes & ")"


        Dim STR As String
        ' The SubSonic builder produces only the SELECT and the joins, and the WHERE and ORDER BY
        ' are appended as raw text, each fragment ending in a space so the next one can follow.
        ' The aliases Remuneracao, ValorDesconto and ValorEntidade are the column names read back
        ' from the rows below.
        STR = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc,
                        DALPESSOAL.Pessoal.NomeColumn.QualifiedName, DALPESSOAL.Pessoal.Columns.Cf,
                        "" & VencimentosDesconto.Columns.IncidenciaVB_Pt & " AS Remuneracao", "" & VencimentosDesconto.Columns.DescontoVB_Pt & " AS ValorDesconto", "" & VencimentosDesconto.Columns.DescontoEntidadeVB_Pt & " AS ValorEntidade").From(VencimentosDesconto.Schema).InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement
        STR += "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " IN " & MesesProcessamentoSALAUX & ") AND (" & Vencimento.Columns.FonteFinanciamento & " = @GetFF_111 ) "
        ' Only discount type 150 with a nonzero DescontoVB_Pt is kept, so a person with no such
        ' discount in the period never appears in the output.
        STR += "AND (" & Desconto.TipoDescontoColumn.QualifiedName & " = 150) AND (" & VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " <> 0) "
        ' The person clause is added only when a person is given. The @_FKPessoal parameter is
        ' supplied in every case and goes unused when the clause is absent.
        If _FKPessoal <> 0 Then
            STR += "AND (" & Vencimento.Columns.Fk_Pessoal & " = @_FKPessoal) "
        End If
        ' Name order here sets the order of CodigosPessoal within each source table, and so the
        ' order of the output lines.
        STR += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName
        ' The code bound to @GetFF_111 is the same FFService.GetFF_111 result later written into
        ' the lines' funding text.
        Dim DTG As DataTable = SQL.Q(ConnString.SubSonicProviderHelpers.Pessoal, STR, SQL.Parameter("IDEscola", IDEscola), New SqlClient.SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF_111", FFService.GetFF_111(Ano, "")), SQL.Parameter("_FKPessoal", _FKPessoal)})

        ' Same statement as the first query, but matched on the FF123 source code, which depends
        ' on the month as well as the year.
        STR = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc,
                        DALPESSOAL.Pessoal.NomeColumn.QualifiedName, DALPESSOAL.Pessoal.Columns.Cf,
                        "" & VencimentosDesconto.Columns.IncidenciaVB_Pt & " AS Remuneracao", "" & VencimentosDesconto.Columns.DescontoVB_Pt & " AS ValorDesconto", "" & VencimentosDesconto.Columns.DescontoEntidadeVB_Pt & " AS ValorEntidade").From(VencimentosDesconto.Schema).InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement
        STR += "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " IN " & MesesProcessamentoSALAUX & ") AND (" & Vencimento.Columns.FonteFinanciamento & " = @GetFF_123 ) "
        STR += "AND (" & Desconto.TipoDescontoColumn.QualifiedName & " = 150) AND (" & VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " <> 0) "
        If _FKPessoal <> 0 Then
            STR += "AND (" & Vencimento.Columns.Fk_Pessoal & " = @_FKPessoal) "
        End If
        STR += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName
        Dim DTG2 As DataTable = SQL.Q(ConnString.SubSonicProviderHelpers.Pessoal, STR, SQL.Parameter("IDEscola", IDEscola), New SqlClient.SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF_123", FFService.GetFF_123(Ano, Mes, "")), SQL.Parameter("_FKPessoal", _FKPessoal)})

        ' Third copy, matched on GetFF242(Ano). All three tables share one column layout, so the
        ' same row readers work on each of them.
        STR = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc,
                        DALPESSOAL.Pessoal.NomeColumn.QualifiedName, DALPESSOAL.Pessoal.Columns.Cf,
                        "" & VencimentosDesconto.Columns.IncidenciaVB_Pt & " AS Remuneracao", "" & VencimentosDesconto.Columns.DescontoVB_Pt & " AS ValorDesconto", "" & VencimentosDesconto.Columns.DescontoEntidadeVB_Pt & " AS ValorEntidade").From(VencimentosDesconto.Schema).InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement
        STR += "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " IN " & MesesProcessamentoSALAUX & ") AND (" & Vencimento.Columns.FonteFinanciamento & " = @GetFF242 ) "
        STR += "AND (" & Desconto.TipoDescontoColumn.QualifiedName & " = 150) AND (" & VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " <> 0) "
        If _FKPessoal <> 0 Then
            STR += "AND (" & Vencimento.Columns.Fk_Pessoal & " = @_FKPessoal) "
        End If
        STR += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName
        Dim DTG3 As DataTable = SQL.Q(ConnString.SubSonicProviderHelpers.Pessoal, STR, SQL.Parameter("IDEscola", IDEscola), New SqlClient.SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF242", GetFF242(Ano)), SQL.Parameter("_FKPessoal", _FKPessoal)})

        ' Distinct people in first-seen order: FF111 people first, then people found only in
        ' FF123, then people found only in FF242.
        Dim CodigosPessoal = New List(Of Integer)()

        ' Salary keys already written into a line, one list per source. They keep the same FF123
        ' or FF242 amounts from being counted twice within a person's lines.
        Dim CodigosVencimentoJaInseridoFF123 As New List(Of Integer)
        Dim CodigosVencimentoJaInseridoFF242 As New List(Of Integer)

        For Each rows As DataRow In DTG.Rows
            If CodigosPessoal.Contains(CInt(rows("FK_Pessoal"))) = False Then
                CodigosPessoal.Add(CInt(rows("FK_Pessoal")))
            End If
        Next
        For Each rows As DataRow In DTG2.Rows
            If CodigosPessoal.Contains(CInt(rows("FK_Pessoal"))) = False Then
                CodigosPessoal.Add(CInt(rows("FK_Pessoal")))
            End If
        Next
        For Each rows As DataRow In DTG3.Rows
            If CodigosPessoal.Contains(CInt(rows("FK_Pessoal"))) = False Then
                CodigosPessoal.Add(CInt(rows("FK_Pessoal")))
            End If
        Next

        ' One employer rate is taken for the whole run and copied into every line as
        ' FatorComparticipacao.
        Dim TaxaADSEEntPatronal = S.DaTaxaADSEEntidadePatronal(True, Ano, Mes)

        ' A single query loads all discount settings of the selected people, and the per-person
        ' loops below filter it in memory with DataTable.Select.
        Dim DS_Descontos As DataSet = DB.Select().From(PessoalDesconto.Schema).Where(PessoalDesconto.Columns.Fk_Pessoal).In(DirectCast(CodigosPessoal, IEnumerable)).ExecuteDataSet()

        For k = 0 To CodigosPessoal.Count - 1
            ' These values are reset for each person, so one person's numbers never carry into the
            ' next.
            Dim NumBeneficiarioADSETemporaria As String = ""
            Dim NumBeneficiarioSO As String = ""
            Dim BeneficiarioEasyPLan As String = ""
            Dim ValorPercentagemBeneficiario As Double = 0

            ' When several rows match code 1 or IDDescADSEF, the last one read wins.
            ' ValorPercentagem is stored as a percent, so 1.5 becomes 0.015. A missing cell gives
            ' the Try default ("" or 0) before formatting.
            For Each rows As DataRow In DS_Descontos.Tables(0).Select("FK_Pessoal = " & CodigosPessoal.Item(k) & " AND FK_Desconto IN (1," & IDDescADSEF & ")")
                BeneficiarioEasyPLan = FormataNumerosBeneficiario(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "NumBeneficiario", ""), 9)
                ValorPercentagemBeneficiario = MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorPercentagem", 0R) / 100
            Next


            ' Code 21 supplies the 11-character SO number. DBNull rows are skipped, which leaves
            ' the empty default.
            For Each rows As DataRow In DS_Descontos.Tables(0).Select("FK_Pessoal = " & CodigosPessoal.Item(k) & " AND FK_Desconto = 21")
                If Not rows("NumBeneficiario") Is DBNull.Value Then
                    NumBeneficiarioSO = FormataNumerosBeneficiario(rows("NumBeneficiario"), 11)
                End If
            Next

            ' Code 2 supplies the 10-character temporary number, with the same null handling as
            ' code 21.
            For Each rows As DataRow In DS_Descontos.Tables(0).Select("FK_Pessoal = " & CodigosPessoal.Item(k) & " AND FK_Desconto = 2")
                If Not rows("NumBeneficiario") Is DBNull.Value Then
                    NumBeneficiarioADSETemporaria = FormataNumerosBeneficiario(rows("NumBeneficiario"), 10)
                End If
            Next
            ' One line per FF111 salary row. The same person's FF123 and FF242 amounts are folded
            ' into the first such line.
            For Each rows As DataRow In DTG.Select("Fk_Pessoal = " & CodigosPessoal.Item(k) & "")
                Dim Vencimento_RemuneracaoSujeitaADSEFF111 As Double = 0
                Dim Vencimento_DescontoADSEFF111 As Double = 0
                Dim Vencimento_ValorPagoEntidadeEmpregadoraFF111 As Double = 0

                ' Despite the FF124 in these names, this middle group holds amounts taken from the
                ' FF123 table.
                Dim Vencimento_RemuneracaoSujeitaADSEFF124 As Double = 0
                Dim Vencimento_DescontoADSEFF124 As Double = 0
                Dim Vencimento_ValorPagoEntidadeEmpregadoraFF124 As Double = 0

                Dim Vencimento_RemuneracaoSujeitaADSEFF242 As Double = 0
                Dim Vencimento_DescontoADSEFF242 As Double = 0
                Dim Vencimento_ValorPagoEntidadeEmpregadoraFF242 As Double = 0


                Dim Totais_RemuneracaoSujeitaADSE As Double = 0
                Dim Totais_DescontoADSE As Double = 0
                Dim Totais_ValorPagoEntidadeEmpregadora As Double = 0


                ' Reimbursement amounts are not computed here and go into every line as 0.
                Dim Vencimento_ReembolsoFF111 As Double = 0
                Dim Vencimento_ReembolsoFF124 As Double = 0
                Dim Vencimento_ReembolsoFF242 As Double = 0
                Dim Totais_Reembolso As Double = 0

                Dim FontesFinanciamentoStr As String = ""

                Dim CF As String = ""

                ' Missing or null cells read as 0 through DataRows.Try.
                Vencimento_RemuneracaoSujeitaADSEFF111 = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "Remuneracao", 0R))
                Vencimento_DescontoADSEFF111 = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorDesconto", 0R))
                Vencimento_ValorPagoEntidadeEmpregadoraFF111 = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorEntidade", 0R))
                ' The values are added. FF123 rows already folded into an earlier line are
                ' skipped.
                If DTG2.Select("FK_Pessoal = " & CodigosPessoal.Item(k) & "").Count <> 0 Then
                    For Each rowsFF124 As DataRow In DTG2.Select("FK_Pessoal = " & CodigosPessoal.Item(k) & "")
                        If CodigosVencimentoJaInseridoFF123.Contains(CInt(rowsFF124("Pk_Vencimento"))) Then Continue For
                        Vencimento_RemuneracaoSujeitaADSEFF124 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF124, "Remuneracao", 0R))
                        Vencimento_DescontoADSEFF124 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF124, "ValorDesconto", 0R))
                        Vencimento_ValorPagoEntidadeEmpregadoraFF124 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF124, "ValorEntidade", 0R))
                        CodigosVencimentoJaInseridoFF123.Add(CInt(rowsFF124("Pk_Vencimento")))
                    Next
                End If

                ' FF242 rows are folded the same way, tracked by their own key list.
                If DTG3.Select("FK_Pessoal = " & CodigosPessoal.Item(k) & "").Count <> 0 Then
                    For Each rowsFF242 As DataRow In DTG3.Select("FK_Pessoal = " & CodigosPessoal.Item(k) & "")
                        If CodigosVencimentoJaInseridoFF242.Contains(CInt(rowsFF242("Pk_Vencimento"))) Then Continue For
                        Vencimento_RemuneracaoSujeitaADSEFF242 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF242, "Remuneracao", 0R))
                        Vencimento_DescontoADSEFF242 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF242, "ValorDesconto", 0R))
                        Vencimento_ValorPagoEntidadeEmpregadoraFF242 += CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rowsFF242, "ValorEntidade", 0R))
                        CodigosVencimentoJaInseridoFF242.Add(CInt(rowsFF242("Pk_Vencimento")))
                    Next
                End If

                Dim PercentagemReembolso As Double = ValorPercentagemBeneficiario
                Dim FatorComparticipacao As Double = TaxaADSEEntPatronal
                ' Each total is the sum of the three sources passed to Arredonda with 2 decimals.
                ' The per-source values go into the line unrounded.
                Totais_RemuneracaoSujeitaADSE = UtilService.Arredonda(Vencimento_RemuneracaoSujeitaADSEFF111 + Vencimento_RemuneracaoSujeitaADSEFF124 + Vencimento_RemuneracaoSujeitaADSEFF242, 2)
                Totais_DescontoADSE = UtilService.Arredonda(Vencimento_DescontoADSEFF111 + Vencimento_DescontoADSEFF124 + Vencimento_DescontoADSEFF242, 2)
                Totais_ValorPagoEntidadeEmpregadora = UtilService.Arredonda(Vencimento_ValorPagoEntidadeEmpregadoraFF111 + Vencimento_ValorPagoEntidadeEmpregadoraFF124 + Vencimento_ValorPagoEntidadeEmpregadoraFF242, 2)

                ' The funding text lists only sources with a nonzero amount, joined by "/". With
                ' FF111 and FF242 nonzero and FF123 zero, it is the FF111 code, "/", then the
                ' FF242 code.
                If Vencimento_RemuneracaoSujeitaADSEFF111 <> 0 Or Vencimento_DescontoADSEFF111 <> 0 Or Vencimento_ValorPagoEntidadeEmpregadoraFF111 <> 0 Then
                    FontesFinanciamentoStr = FFService.GetFF_111(Ano, "")
                End If
                If Vencimento_RemuneracaoSujeitaADSEFF124 <> 0 Or Vencimento_DescontoADSEFF124 <> 0 Or Vencimento_ValorPagoEntidadeEmpregadoraFF124 <> 0 Then
                    If Trim(FontesFinanciamentoStr) = "" Then
                        FontesFinanciamentoStr = FFService.GetFF_123(Ano, Mes, "")
                    Else
                        FontesFinanciamentoStr += "/" & FFService.GetFF_123(Ano, Mes, "")
                    End If
                End If
                If Vencimento_RemuneracaoSujeitaADSEFF242 <> 0 Or Vencimento_DescontoADSEFF242 <> 0 Or Vencimento_ValorPagoEntidadeEmpregadoraFF242 <> 0 Then
                    If Trim(FontesFinanciamentoStr) = "" Then
                        FontesFinanciamentoStr = GetFF242(Ano)
                    Else
                        FontesFinanciamentoStr = FontesFinanciamentoStr & "/" & GetFF242(Ano)
                    End If
                End If
                ' A line whose amounts are all zero still gets the FF111 code.
                If Trim(FontesFinanciamentoStr) = "" Then
                    FontesFinanciamentoStr = FFService.GetFF_111(Ano, "")
                End If
                ' CF must be empty or numeric text, because CInt converts it when the line is
                ' built.
                If rows("CF") Is DBNull.Value = False Then
                    CF = rows("CF")
                End If
                ' Mid keeps the first 60 characters of the name. The PK_Vencimento stored is that
                ' of the FF111 row, even when FF123 and FF242 amounts are folded into it.
                L.Add(New DTOLinhaFicheiroADSE(0, 0, CInt(rows("PK_Vencimento")), CInt(rows("FK_Pessoal")), CInt(rows("NumProc")),
                                               Mid(rows("Nome"), 1, 60), If(CF = "", 0, CInt(CF)), BeneficiarioEasyPLan, NumBeneficiarioADSETemporaria, NumBeneficiarioSO,
                                               DataVen, MesColecta, DataVen, 0, "", "", FontesFinanciamentoStr,
                                               Vencimento_RemuneracaoSujeitaADSEFF111, Vencimento_RemuneracaoSujeitaADSEFF124, Vencimento_RemuneracaoSujeitaADSEFF242, Totais_RemuneracaoSujeitaADSE,
                                               Vencimento_DescontoADSEFF111, Vencimento_DescontoADSEFF124, Vencimento_DescontoADSEFF242, Totais_DescontoADSE,
                                               Vencimento_ValorPagoEntidadeEmpregadoraFF111, Vencimento_ValorPagoEntidadeEmpregadoraFF124, Vencimento_ValorPagoEntidadeEmpregadoraFF242, Totais_ValorPagoEntidadeEmpregadora, FatorComparticipacao, PercentagemReembolso, False,
                                               Vencimento_ReembolsoFF111, Vencimento_ReembolsoFF124, Vencimento_ReembolsoFF242, Totais_Reembolso, False))
            Next
            ' FF123 rows not yet folded into an FF111 line become lines of their own. Each has its
            ' FF123 amounts in the middle slot, zeros for the other sources, and totals equal to
            ' that single amount, unrounded.
            For Each rows As DataRow In DTG2.Select("Fk_Pessoal = " & CodigosPessoal.Item(k) & "")
                Dim Vencimento_RemuneracaoSujeitaADSE As Double = 0
                Dim Vencimento_DescontoADSE As Double = 0
                Dim Vencimento_ValorPagoEntidadeEmpregadora As Double = 0
                Dim Vencimento_Reembolso As Double = 0
                Dim FonteFin As String = FFService.GetFF_123(Ano, Mes, "")
                If CodigosVencimentoJaInseridoFF123.Contains(rows("Pk_Vencimento")) = False Then
                    Vencimento_RemuneracaoSujeitaADSE = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "Remuneracao", 0R))
                    Vencimento_DescontoADSE = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorDesconto", 0R))
                    Vencimento_ValorPagoEntidadeEmpregadora = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorEntidade", 0R))
                    Dim CF As String = MilaLia.Core.Extensions.Data.DataRows.Try(rows, "CF", "")
                    L.Add(New DTOLinhaFicheiroADSE(0, 0, CInt(rows("PK_Vencimento")), CInt(rows("FK_Pessoal")), CInt(rows("NumProc")),
                                                   Mid(rows("Nome"), 1, 60), If(CF = "", 0, CInt(CF)), BeneficiarioEasyPLan, NumBeneficiarioADSETemporaria, NumBeneficiarioSO,
                                                   DataVen, MesColecta, DataVen, 0, "", "", FonteFin,
                                                   0, Vencimento_RemuneracaoSujeitaADSE, 0, Vencimento_RemuneracaoSujeitaADSE,
                                                   0, Vencimento_DescontoADSE, 0, Vencimento_DescontoADSE,
                                                   0, Vencimento_ValorPagoEntidadeEmpregadora, 0, Vencimento_ValorPagoEntidadeEmpregadora,
                                                   TaxaADSEEntPatronal, ValorPercentagemBeneficiario, False,
                                                   0, Vencimento_Reembolso, 0, Vencimento_Reembolso, False))
                    CodigosVencimentoJaInseridoFF242.Add(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "Pk_Vencimento", 0))
                End If
            Next

            ' Remaining FF242 rows become lines with their amounts only in the third slot, and
            ' each key is recorded once its line is added.
            For Each rows As DataRow In DTG3.Select("Fk_Pessoal = " & CodigosPessoal.Item(k) & "")
                Dim Vencimento_RemuneracaoSujeitaADSE As Double = 0
                Dim Vencimento_DescontoADSE As Double = 0
                Dim Vencimento_ValorPagoEntidadeEmpregadora As Double = 0
                Dim Vencimento_Reembolso As Double = 0
                Dim FonteFin As String = GetFF242(Ano)
                If CodigosVencimentoJaInseridoFF242.Contains(rows("Pk_Vencimento")) = False Then
                    Vencimento_RemuneracaoSujeitaADSE = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "Remuneracao", 0R))
                    Vencimento_DescontoADSE = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorDesconto", 0R))
                    Vencimento_ValorPagoEntidadeEmpregadora = CDbl(MilaLia.Core.Extensions.Data.DataRows.Try(rows, "ValorEntidade", 0R))
                    Dim CF As String = MilaLia.Core.Extensions.Data.DataRows.Try(rows, "CF", "")
                    L.Add(New DTOLinhaFicheiroADSE(0, 0, CInt(rows("PK_Vencimento")), CInt(rows("FK_Pessoal")), CInt(rows("NumProc")),
                                                   Mid(rows("Nome"), 1, 60), If(CF = "", 0, CInt(CF)), BeneficiarioEasyPLan, NumBeneficiarioADSETemporaria, NumBeneficiarioSO,
                                                   DataVen, MesColecta, DataVen, 0, "", "", FonteFin,
                                                   0, 0, Vencimento_RemuneracaoSujeitaADSE, Vencimento_RemuneracaoSujeitaADSE,
                                                   0, 0, Vencimento_DescontoADSE, Vencimento_DescontoADSE,
                                                   0, 0, Vencimento_ValorPagoEntidadeEmpregadora, Vencimento_ValorPagoEntidadeEmpregadora,
                                                   TaxaADSEEntPatronal, ValorPercentagemBeneficiario, False,
                                                   0, 0, Vencimento_Reembolso, Vencimento_Reembolso, False))
                    CodigosVencimentoJaInseridoFF242.Add(CInt(rows("Pk_Vencimento")))
                End If
            Next
        Next

        ' L is the same list object that was received, now with this run's lines appended.
        Return L
    End Function

    ''' <summary>
    ''' Passes the number through RetiraLetrasDaString and then fills it on the left with "0" up to
    ''' TamanhoTotal. Callers ask for 9, 10 or 11 characters depending on the discount code.
    ''' </summary>
    Private Function FormataNumerosBeneficiario(Numero As String, TamanhoTotal As Integer) As String
        Dim NumberStringAux As String = UtilService.RetiraLetrasDaString(Numero)
        NumberStringAux = UtilService.ColocaValoresParaPreencheString_Esquerda(NumberStringAux, TamanhoTotal, "0")
        Return NumberStringAux
    End Function

End Class
End Namespace
