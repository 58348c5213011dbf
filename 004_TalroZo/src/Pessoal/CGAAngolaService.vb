' Builds the lines of a CGA contribution file for one school, year and month, and appends them as
' DTOLinhaFicheiroCGA items to the caller's list L. It runs three queries for discount rows of one
' discount type, one for each of the funding sources FF111, FF123 and FF242, then visits each
' employee found in any of them once. For each employee, the FF111 rows give the main lines and
' take in that employee's FF123 and FF242 amounts. Two lists of used Pk_Vencimento values make
' sure any FF123 or FF242 row not taken in that way is written on a line of its own. The
' beneficiary number and percentage come from the DataSet passed in, and the method returns
' nothing beyond what it adds to L.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Notificacoes
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

Namespace Pessoal
''' <summary>
''' The class has no fields; all working data lives in locals of the method, so separate calls share
''' nothing.
''' </summary>
Public Class CGAAngolaService

    ''' <summary>
    ''' Preenche o Ficheiro das CGAs em Angola
    ''' </summary>
    Sub CalculaValoresFicheiroCGA_DescontosPT(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal L As List(Of TalroZo.DALDTOs.DTOLinhaFicheiroCGA), ByVal DSPessoalDescontos As DataSet)
        ' StrMeses opens a parenthesis and leaves it open; the WHERE clauses append "))" after it,
        ' closing the list and the condition together. With Mes = 5 the list grows to "(5, 25, 35,
        ' 45" and the filter reads Mes IN (5, 25, 35, 45)). With Mes = 12 it holds 12, 212, 312,
        ' 412.
        Dim StrMeses As String = "(" & Mes & ""
        Dim Producao As New GLOBAL_.UtilService
        Dim Vencimentos As New UtilVencimentosService

        StrMeses &= ", 2" & Mes
        StrMeses &= ", 3" & Mes
        StrMeses &= ", 4" & Mes

        'BUSCAR A TODOS OS VENCIMENTOS COM DESCONTOS E SUBSIDIOS DE CGA PARA A FF111
        Dim SqlPessoal111 As String
        ' The four VencimentosDesconto _Pt columns are aliased EntidadePatronalCGA, Remuneracao,
        ' Desconto and EntidadePatronal, and the loops below read rows only by those alias names,
        ' so renaming an alias breaks every later lookup. The joins link VencimentosDesconto to
        ' Vencimento, Desconto and Pessoal.
        SqlPessoal111 = DALGESTREC.DB.Select(
                        GalmelioDal.DALPESSOAL.Vencimento.Columns.Pk_Vencimento, GalmelioDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal, GalmelioDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc,
                        GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.Taxa_PtColumn.QualifiedName & " As EntidadePatronalCGA ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS Remuneracao ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " AS Desconto ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName & " AS EntidadePatronal"
        ).From(DALPESSOAL.VencimentosDesconto.Schema).InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).BuildSqlStatement()
        ' School, year and FF code are bound parameters, while the month list is put into the SQL
        ' text directly; that works here only because Mes is an Integer.
        SqlPessoal111 &= "WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " IN " & StrMeses & ")) AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @GetFF111) "
        ' Only discount type 140 rows with a nonzero IncidenciaVB_Pt are returned, so every row
        ' has a nonzero Remuneracao. Ordering by name makes the employees first seen in FF111 come
        ' out in name order.
        SqlPessoal111 &= "AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 140) AND (" & GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " <> 0) "
        SqlPessoal111 &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName

        Dim DTDescontosPessoal111 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SqlPessoal111, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF111", GLOBAL_.FFService.GetFF_111(Ano, "")))


        'BUSCAR A TODOS OS VENCIMENTOS COM DESCONTOS E SUBSIDIOS DE CGA PARA A FF242
        Dim SqlPessoal242 As String
        ' Same select as the FF111 query; only the funding source parameter differs, so a column
        ' change must be made in all three queries.
        SqlPessoal242 = DALGESTREC.DB.Select(
                        GalmelioDal.DALPESSOAL.Vencimento.Columns.Pk_Vencimento, GalmelioDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal, GalmelioDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc,
                        GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.Taxa_PtColumn.QualifiedName & " As EntidadePatronalCGA ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS Remuneracao ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " AS Desconto ",
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName & " AS EntidadePatronal"
        ).From(DALPESSOAL.VencimentosDesconto.Schema).InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).BuildSqlStatement()
        SqlPessoal242 &= "WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " IN " & StrMeses & ")) AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @GetFF242) "
        SqlPessoal242 &= "AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 140) AND (" & GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " <> 0) "
        SqlPessoal242 &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName

        ' The FF242 code depends only on the year, and the same GetFF242(Ano) call later labels
        ' the lines, so the filter and the label stay in step.
        Dim DTDescontosPessoal242 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SqlPessoal242, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF242", UtilVencimentosService.GetFF242(Ano)))


        'BUSCAR A TODOS OS VENCIMENTOS COM DESCONTOS E SUBSIDIOS DE CGA PARA A FF123
        Dim SqlPessoal123 As String
        SqlPessoal123 = DALGESTREC.DB.Select( _
                        GalmelioDal.DALPESSOAL.Vencimento.Columns.Pk_Vencimento, GalmelioDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal, GalmelioDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, _
                        GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName, _
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.Taxa_PtColumn.QualifiedName & " As EntidadePatronalCGA ", _
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS Remuneracao ", _
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoVB_PtColumn.QualifiedName & " AS Desconto ", _
                        GalmelioDal.DALPESSOAL.VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName & " AS EntidadePatronal" _
        ).From(DALPESSOAL.VencimentosDesconto.Schema).InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).BuildSqlStatement()
        SqlPessoal123 &= "WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " IN " & StrMeses & ")) AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @GetFF123) "
        SqlPessoal123 &= "AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 140) AND (" & GalmelioDal.DALPESSOAL.VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " <> 0) "
        SqlPessoal123 &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName

        ' Unlike the other two codes, the FF123 code also depends on Mes; GetFF_123(Ano, Mes, "")
        ' is called again later for the FF label with the same arguments.
        Dim DTDescontosPessoal123 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SqlPessoal123, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("GetFF123", GLOBAL_.FFService.GetFF_123(Ano, Mes, "")))


        ' ListPessoal holds each employee key once, in first-seen order: FF111 rows, then FF123,
        ' then FF242. The two other lists collect Pk_Vencimento values of FF123 and FF242 rows
        ' already written, and they persist across all employees of the call.
        Dim ListPessoal As New List(Of Integer)
        Dim ListPessoalDescontos123 As New List(Of Integer)
        Dim ListPessoalDescontos242 As New List(Of Integer)

        ' Contains makes each key unique, at the cost of a linear scan per row.
        For Each Linha As DataRow In DTDescontosPessoal111.Rows
            If Not ListPessoal.Contains(Linha("FK_Pessoal")) Then
                ListPessoal.Add(Linha("FK_Pessoal"))
            End If
        Next
        For Each Linha As DataRow In DTDescontosPessoal123.Rows
            If Not ListPessoal.Contains(Linha("FK_Pessoal")) Then
                ListPessoal.Add(Linha("FK_Pessoal"))
            End If
        Next
        For Each Linha As DataRow In DTDescontosPessoal242.Rows
            If Not ListPessoal.Contains(Linha("FK_Pessoal")) Then
                ListPessoal.Add(Linha("FK_Pessoal"))
            End If
        Next

        ' The situation code row whose Codigo is "01" is loaded once and reused on every line, as
        ' are the fixed ContaDependentes and CodigoZona values.
        Dim CodigoCGA = New DALPESSOAL.CodigosSituacaoCGA(DALPESSOAL.CodigosSituacaoCGA.Columns.Codigo, "01")
        Dim ContaDependentes As Integer = 0
        Dim CodigoZona As Integer = 30
        ' Every line carries the first day of the requested month as its worked date.
        Dim StrDataTrabalhada As String = New Date(Ano, Mes, 1).Date.To_ddmmyyyy_ZeroPadded

        For i As Integer = 0 To ListPessoal.Count - 1
            Dim StrNumBeneficiario As String = ""
            Dim DblPercentagemBeneficiario As Double = 0
            ' When several rows match the employee, the last non-null value of each column wins on
            ' its own, so the number and the percentage may come from different rows. A
            ' ValorPercentagem of 25 becomes 0.25. Both are reset for each employee because they
            ' are declared with initializers inside this loop.
            Dim LinhasBeneficiario() = DSPessoalDescontos.Tables(0).Select("FK_Pessoal = " & ListPessoal(i) & "")
            For j As Integer = 0 To LinhasBeneficiario.Length - 1
                If Not LinhasBeneficiario(j)("NumBeneficiario") Is System.DBNull.Value Then
                    StrNumBeneficiario = LinhasBeneficiario(j)("NumBeneficiario")
                End If
                If Not LinhasBeneficiario(j)("ValorPercentagem") Is System.DBNull.Value Then
                    DblPercentagemBeneficiario = LinhasBeneficiario(j)("ValorPercentagem") / 100
                End If
            Next

            ' Each FF111 row gives one line, and the employee's FF123 and FF242 amounts are added
            ' to the first of those lines only. If an employee has several FF123 or FF242 rows,
            ' their values are summed. Every one of those rows is marked as used, so the loops
            ' below will not write it again.
            For Each Linha111 As DataRow In DTDescontosPessoal111.Select("Fk_Pessoal = " & ListPessoal(i) & "")
                Dim RemuneracaoFF111_152, RemuneracaoFF111_147, EntidadePatronal, RemuneracaoFF242_152, RemuneracaoFF242_147, EntidadePatronal242 As Double

                Dim RemuneracaoTotal, DescontoTotal, EntidadePatronalTotal As Double
                Dim FF As String
                Dim RemuneracaoFF123_152, RemuneracaoFF123_147, EntidadePatronal123, PercentagemCGA As Double

                ' A VB local declared without an initializer inside a loop keeps its value from
                ' the previous pass, so this explicit zeroing is what resets the sums for each
                ' FF111 row. Without it, FF123 and FF242 totals would carry over into the
                ' employee's next line.
                RemuneracaoFF111_152 = 0
                RemuneracaoFF111_147 = 0
                EntidadePatronal = 0
                RemuneracaoFF242_152 = 0
                RemuneracaoFF242_147 = 0
                EntidadePatronal242 = 0
                RemuneracaoTotal = 0
                DescontoTotal = 0
                EntidadePatronalTotal = 0
                FF = ""
                RemuneracaoFF123_152 = 0
                RemuneracaoFF123_147 = 0
                EntidadePatronal123 = 0
                ' The rate starts from this FF111 row and is overwritten by every FF123 row and
                ' then every FF242 row taken in below, so the last row taken in sets the rate on
                ' the line.
                PercentagemCGA = Producao.Arredonda(DataRows.Try(Of Double)(Linha111, "EntidadePatronalCGA", 0), 2) / 100


                ' These reads have no Try default, unlike the FF123 and FF242 reads, so a DBNull
                ' here would not become 0.
                RemuneracaoFF111_152 = Linha111("Remuneracao")
                RemuneracaoFF111_147 = Linha111("Desconto")
                EntidadePatronal = Linha111("EntidadePatronal")


                If DTDescontosPessoal123.Select("FK_Pessoal = " & ListPessoal(i) & "").Length <> 0 Then
                    For Each Linha123 As DataRow In DTDescontosPessoal123.Select("FK_Pessoal = " & ListPessoal(i) & "")
                        ' Rows already in the used list are skipped. On a second FF111 row for the
                        ' same employee all FF123 rows are already used, so that line keeps zero
                        ' FF123 amounts.
                        If Not ListPessoalDescontos123.Contains(Linha123("Pk_Vencimento")) Then
                        RemuneracaoFF123_152 += DataRows.Try(Of Double)(Linha123, "Remuneracao", 0)
                        RemuneracaoFF123_147 += DataRows.Try(Of Double)(Linha123, "Desconto", 0)
                        EntidadePatronal123 += DataRows.Try(Of Double)(Linha123, "EntidadePatronal", 0)

                        'Percentagem CGA
                        PercentagemCGA = Producao.Arredonda(DataRows.Try(Of Double)(Linha123, "EntidadePatronalCGA", 0), 2) / 100

                        ListPessoalDescontos123.Add(Linha123("Pk_Vencimento"))
                        End If

                    Next
                End If

                If DTDescontosPessoal242.Select("FK_Pessoal = " & ListPessoal(i) & " ").Length <> 0 Then
                    For Each Linha242 As DataRow In DTDescontosPessoal242.Select("FK_Pessoal = " & ListPessoal(i) & "")
                        ' The same taking-in as for FF123; marking each row here keeps the FF242
                        ' loop further down from writing it again.
                        If Not ListPessoalDescontos242.Contains(Linha242("Pk_Vencimento")) Then
                        RemuneracaoFF242_152 += DataRows.Try(Of Double)(Linha242, "Remuneracao", 0)
                        RemuneracaoFF242_147 += DataRows.Try(Of Double)(Linha242, "Desconto", 0)
                        EntidadePatronal242 += DataRows.Try(Of Double)(Linha242, "EntidadePatronal", 0)

                        'Percentagem CGA
                        PercentagemCGA = Producao.Arredonda(DataRows.Try(Of Double)(Linha242, "EntidadePatronalCGA", 0), 2) / 100

                        ListPessoalDescontos242.Add(Linha242("Pk_Vencimento"))
                        End If

                    Next
                End If

                ' The totals add the three sources and each is passed through Arredonda with 2.
                RemuneracaoTotal = Producao.Arredonda(RemuneracaoFF111_152 + RemuneracaoFF123_152 + RemuneracaoFF242_152, 2)
                DescontoTotal = Producao.Arredonda(RemuneracaoFF111_147 + RemuneracaoFF123_147 + RemuneracaoFF242_147, 2)
                EntidadePatronalTotal = Producao.Arredonda(EntidadePatronal + EntidadePatronal123 + EntidadePatronal242, 2)


                ' The FF label lists, in the order FF111, FF123, FF242, each source with a nonzero
                ' amount, joined by "/". For example, nonzero FF111 and FF242 amounts give the
                ' FF111 code, a slash, then the FF242 code.
                If RemuneracaoFF111_152 <> 0 Or RemuneracaoFF111_147 <> 0 Or EntidadePatronal <> 0 Then
                    FF = GLOBAL_.FFService.GetFF_111(Ano, "")
                End If
                If RemuneracaoFF123_152 <> 0 Or RemuneracaoFF123_147 <> 0 Or EntidadePatronal123 <> 0 Then
                    If Trim(FF) = "" Then
                        FF = GLOBAL_.FFService.GetFF_123(Ano, Mes, "")
                    Else
                        FF &= "/" & GLOBAL_.FFService.GetFF_123(Ano, Mes, "")
                    End If
                End If
                If RemuneracaoFF242_152 <> 0 Or RemuneracaoFF242_147 <> 0 Or EntidadePatronal242 <> 0 Then
                    If Trim(FF) = "" Then
                        FF = UtilVencimentosService.GetFF242(Ano)
                    Else
                        FF &= "/" & UtilVencimentosService.GetFF242(Ano)
                    End If
                End If
                ' If no source had a nonzero amount, the line is still labelled with the FF111
                ' code.
                If Trim(FF) = "" Then
                    FF = GLOBAL_.FFService.GetFF_111(Ano, "")
                End If

                ' Identifying fields come from the FF111 row. The amounts go in the order FF111,
                ' FF242, totals, and the FF123 amounts come last. The rate argument is
                ' PercentagemCGA times 100 when it is nonzero; otherwise it is the unconverted
                ' rate of the FF111 row.
                L.Add(New DTOLinhaFicheiroCGA(0, FF, Linha111("PK_Vencimento"), Linha111("FK_Pessoal"), Linha111("NumProc"), Linha111("Nome"), StrNumBeneficiario, CodigoCGA.Pk_CodigoSituacaoCGA, CodigoCGA.Codigo, CodigoCGA.Designacao, StrDataTrabalhada, ContaDependentes, CodigoZona, 0, 0, "", RemuneracaoFF111_152, RemuneracaoFF111_147, EntidadePatronal, RemuneracaoFF242_152, RemuneracaoFF242_147, EntidadePatronal242, RemuneracaoTotal, DescontoTotal, EntidadePatronalTotal, DblPercentagemBeneficiario, If(PercentagemCGA <> 0, PercentagemCGA * 100, DataRows.Try(Of Double)(Linha111, "EntidadePatronalCGA", 0)), False, False, RemuneracaoFF123_152, RemuneracaoFF123_147, EntidadePatronal123))

            Next

            ' The inner loop walks the same rows as this outer one and marks each one used, so
            ' every line is written on the first outer pass and later passes add nothing. Unused
            ' FF123 rows remain only for employees with no FF111 row, because the first FF111 line
            ' takes in all of them.
            For Each Linha123 As DataRow In DTDescontosPessoal123.Select("Fk_Pessoal = " & ListPessoal(i) & "")
                Dim RemuneracaoFF123_152, RemuneracaoFF123_147, EntidadePatronal123 As Double
                Dim FF As String

                RemuneracaoFF123_152 = 0
                RemuneracaoFF123_147 = 0
                EntidadePatronal123 = 0


                FF = GLOBAL_.FFService.GetFF_123(Ano, Mes, "")

                For Each Linha123_2 As DataRow In DTDescontosPessoal123.Select("FK_Pessoal = " & ListPessoal(i) & "")
                    If Not ListPessoalDescontos123.Contains(Linha123_2("Pk_Vencimento")) Then
                        ' Values are assigned, not summed, because each remaining FF123 row
                        ' becomes its own line.
                        RemuneracaoFF123_152 = DataRows.Try(Of Double)(Linha123_2, "Remuneracao", 0)
                        RemuneracaoFF123_147 = DataRows.Try(Of Double)(Linha123_2, "Desconto", 0)
                        EntidadePatronal123 = DataRows.Try(Of Double)(Linha123_2, "EntidadePatronal", 0)

                        ' FF111 and FF242 amounts are zero; the FF123 amounts fill both the total
                        ' slots and the trailing FF123 slots, and the rate is the row's value as
                        ' stored.
                        L.Add(New DTOLinhaFicheiroCGA(0, FF, Linha123_2("PK_Vencimento"), Linha123_2("FK_Pessoal"), Linha123_2("NumProc"), Linha123_2("Nome"), StrNumBeneficiario, CodigoCGA.Pk_CodigoSituacaoCGA, CodigoCGA.Codigo, CodigoCGA.Designacao, StrDataTrabalhada, ContaDependentes, CodigoZona, 0, 0, "", 0, 0, 0, 0, 0, 0, RemuneracaoFF123_152, RemuneracaoFF123_147, EntidadePatronal123, DblPercentagemBeneficiario, DataRows.Try(Of Double)(Linha123_2, "EntidadePatronalCGA", 0), False, False, RemuneracaoFF123_152, RemuneracaoFF123_147, EntidadePatronal123))
                        ListPessoalDescontos123.Add(Linha123_2("Pk_Vencimento"))
                    End If
                Next
            Next

            ' Same single-pass pattern as the FF123 loop. An employee with FF123 rows but no FF111
            ' row gets separate FF123 and FF242 lines, since the FF123 loop takes in nothing from
            ' FF242.
            For Each Linha242 As DataRow In DTDescontosPessoal242.Select("Fk_Pessoal = " & ListPessoal(i) & "")
                Dim RemuneracaoFF242_152, RemuneracaoFF242_147, EntidadePatronal242 As Double
                Dim FF As String

                RemuneracaoFF242_152 = 0
                RemuneracaoFF242_147 = 0
                EntidadePatronal242 = 0


                FF = UtilVencimentosService.GetFF242(Ano)

                For Each Linha242_2 As DataRow In DTDescontosPessoal242.Select("FK_Pessoal = " & ListPessoal(i) & "")
                    If Not ListPessoalDescontos242.Contains(Linha242_2("Pk_Vencimento")) Then
                        RemuneracaoFF242_152 = DataRows.Try(Of Double)(Linha242_2, "Remuneracao", 0)
                        RemuneracaoFF242_147 = DataRows.Try(Of Double)(Linha242_2, "Desconto", 0)
                        EntidadePatronal242 = DataRows.Try(Of Double)(Linha242_2, "EntidadePatronal", 0)

                        ' The FF242 amounts fill both the FF242 slots and the totals, while the
                        ' FF111 and trailing FF123 slots are zero.
                        L.Add(New DTOLinhaFicheiroCGA(0, FF, Linha242_2("PK_Vencimento"), Linha242_2("FK_Pessoal"), Linha242_2("NumProc"), Linha242_2("Nome"), StrNumBeneficiario, CodigoCGA.Pk_CodigoSituacaoCGA, CodigoCGA.Codigo, CodigoCGA.Designacao, StrDataTrabalhada, ContaDependentes, CodigoZona, 0, 0, "", 0, 0, 0, RemuneracaoFF242_152, RemuneracaoFF242_147, EntidadePatronal242, RemuneracaoFF242_152, RemuneracaoFF242_147, EntidadePatronal242, DblPercentagemBeneficiario, DataRows.Try(Of Double)(Linha242_2, "EntidadePatronalCGA", 0), False, False, 0, 0, 0))
                        ListPessoalDescontos242.Add(Linha242_2("Pk_Vencimento"))
                    End If
                Next
            Next

        Next

    End Sub


End Class

End Namespace
