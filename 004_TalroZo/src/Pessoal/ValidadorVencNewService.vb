' Runs independent month-end validations over payroll records for one school, year and month,
' returning the records that fail each rule. Each check builds SQL from DALPESSOAL qualified
' column names or plain table names and runs it through SQL.Q with named @ parameters. It then
' cross-matches the resulting DataTables in memory with DataTable.Select, Distinct or list
' lookups. Most checks return DTOValidadorDadosFunc items with vencimento key, person key,
' Numproc, Nome, Docente flag and a detail text; one returns DTOFolhaVencimentos per funding
' source. The class has no fields and each call creates its own helpers, so checks run in any
' order, and an empty list means nothing was flagged.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService

Namespace Pessoal
''' <summary>
''' Most checks fill DTOValidadorDadosFunc in the same order: vencimento key first (0 where there is
''' none), then person key, Numproc, Nome, the Docente flag, three numeric slots left at 0 or
''' Nothing, and a free-text detail. Docente is True only when the column is non-null and equals "S"
''' after trimming, so any other value, including lowercase "s", gives False.
''' </summary>
Public Class ValidadorVencNewService

    ''' <summary>
    ''' Flags people who have more than one vencimento in the month and also carry a positive total
    ''' of TipoDesconto 9 discounts, reporting that total. Two queries are needed because the first
    ''' counts vencimentos over Vencimento and Pessoal alone, while counting inside the discount
    ''' join of the second would count discount rows instead of vencimentos.
    ''' </summary>
    Public Function Check_Vencimentos2FFComPenhoras(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' COUNT runs over the Vencimento to Pessoal join, which yields one row per vencimento, so
        ' HAVING COUNT > 1 keeps only people with at least two vencimentos for this school, year
        ' and month.
        Dim Query As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "HAVING (COUNT(" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ") > 1) "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        ' No person qualifies, so the discount query is skipped and the empty list is returned.
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' These person keys feed the IN list of the second query, so the discount totals are
        ' computed only for the people found above.
        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.Distinct("Pk_Pessoal").ToList

        ' Sums the VencimentosDesconto values of TipoDesconto 9 per person across all of that
        ' person's vencimentos in the month, and MAX picks the highest vencimento key to attach
        ' the result to. The person filter sits in HAVING on the grouped key, and SUM > 0 drops
        ' people whose type-9 values total zero or less.
        Query = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", SUM(" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & ") AS TotalPenhora "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 9) AND " & " (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "GROUP BY " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " "
        Query &= "HAVING  (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaFuncionarios, "") & ") AND (SUM(" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & ") > 0) "
        Dim DT_PenhorasFuncionario As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        ' Walks the first result so each listed person is checked; a person missing from
        ' DT_PenhorasFuncionario has no positive type-9 total and is skipped by the Continue For.
        For Each Row As DataRow In DT_Resultados.Rows
            Dim PK_Pesspal As Integer = Row.Try("Pk_Pessoal", 0)
            Dim Rows_Penhora As DataRow() = DT_PenhorasFuncionario.Select("FK_Pessoal = " & PK_Pesspal & "")
            If Rows_Penhora Is Nothing OrElse Rows_Penhora.Count = 0 Then Continue For

            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ' Only the single grouped row of the person is read. Example: type-9 values 120.40 and
            ' 80.20 on two vencimentos give TotalPenhora 200.60, passed through Arredonda to two
            ' decimals and appended to "Valor da Penhora: ", against the larger of the two
            ' vencimento keys.
            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Rows_Penhora(0).Try("PKVencimento", 0), PK_Pesspal, Numproc, Nome, Docente, 0, 0, 0, "Valor da Penhora: " & Arredonda(Rows_Penhora(0).Try("TotalPenhora", 0.0), 2)))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Compares, per person and per type-9 discount, the amount withheld in the month with the
    ''' amount returned by PenhorasService.GetValorMaximoParaDescontoPenhora for the recomputed
    ''' vencimento, and flags any mismatch with the computed value. Angola and NIFEscola are only
    ''' forwarded to DaVencimentoFuncionario.
    ''' </summary>
    Public Function Check_VencimentosComPenhorasSemMaximoPenhorado(IDEscola As Integer, Ano As Integer, Mes As Integer, Angola As Boolean, NIFEscola As String) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' For the year named in the Case, months before 6 return an empty list; every other year
        ' and month goes on to the query.
        Select Case Ano
            Case 2019 : If Mes < 6 Then Return ListaFeedBackFinal
        End Select

        ' Groups by person and Pk_Desconto, so a person with two different type-9 discounts gets
        ' two rows and each is checked on its own. Total sums that discount's VencimentosDesconto
        ' values, and MAX gives one vencimento key and one PessoalDesconto key per group.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", "
        Query &= DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", SUM(" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & ") AS Total, " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & ", MAX(" & DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn.QualifiedName & ") AS PKPessoalDesconto "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 9)  "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " "
        ' COUNT(Pk_Desconto) counts the joined VencimentosDesconto rows of the group, so only
        ' discounts appearing on more than one row in the month reach the calculation; a discount
        ' on a single row is not checked here.
        Query &= "HAVING (COUNT(" & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & ") > 1) "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' Helpers are created once per call and reused for every row; the minimum wage value
        ' depends only on Ano, so it is fetched once before the loop.
        Dim VencimentosService As New VencimentosService
        Dim PenhorasService As New PenhorasService
        Dim UtilsService As New UtilVencimentosService
        Dim SalarioMinimoNacional As Double = New UtilVencimentosNew().GetValorSalarioMinimoNacional(Ano)

        For Each Row As DataRow In DT_Resultados.Rows
            Dim PK_Pesspal As Integer = Row.Try("Pk_Pessoal", 0)
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")

            Dim Docente As Boolean = False
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            Dim PKVencimento As Integer = Row.Try("PKVencimento", 0)

            ' Rebuilds the person's vencimento through VencimentosService, pinned to PKVencimento,
            ' to obtain the Vencimentos_Abonos and Vencimentos_Descontos lists passed to the
            ' penhora calculation below.
            Dim VencimentoFunc As DTOVencimento = VencimentosService.DaVencimentoFuncionario(IDEscola, PK_Pesspal, Ano, Mes, 0, 0, 0, True, "", PKVencimento, "", False, -1, Angola, 0, NIFEscola, False)
            ' GetDadosDescontoFuncionario loads this person's configuration for the grouped
            ' discount; without _DescontoPenhoraDetalhes there is no _AbonosDescontar list to
            ' compute from, so the row is skipped rather than flagged.
            Dim DescontoPenhora As DTOPessoalDescontos = UtilsService.GetDadosDescontoFuncionario(PK_Pesspal, Row.Try("Pk_Desconto", 0), Row.Try("PKPessoalDesconto", 0), 0)
            If DescontoPenhora._DescontoPenhoraDetalhes Is Nothing Then Continue For

            ' Item1 is used as the base the limit applies to and Item2 as the mandatory discounts
            ' deducted from it; which abonos count is driven by the penhora's _AbonosDescontar
            ' list.
            Dim AbonosDescontosPenhoraIncide As Tuple(Of Double, Double) = PenhorasService.GetAbonosDescontosParaValorIncidencia(PK_Pesspal, Ano, Mes, VencimentoFunc.Vencimentos_Abonos, VencimentoFunc.Vencimentos_Descontos, DescontoPenhora._DescontoPenhoraDetalhes._AbonosDescontar)
            Dim LimitePenhoraFunc As Double = AbonosDescontosPenhoraIncide.Item1
            Dim DescontosObrigatorios As Double = AbonosDescontosPenhoraIncide.Item2
            ' Worked example: Item1 1200.00 and Item2 300.00 give ValorMaximo 900.00 and two
            ' thirds of it, 600.00. These, with the base, the discounts and the minimum wage, go
            ' to GetValorMaximoParaDescontoPenhora, whose Item2 becomes the expected amount.
            Dim ValorMaximo As Double = Arredonda(LimitePenhoraFunc - DescontosObrigatorios, 2)
            Dim ValorObrigatorioDescontoPenhorangiculo As Double = Arredonda(ValorMaximo * (2 / 3), 2)
            Dim PenhoraDescontosLimitePenhora As Tuple(Of Double, Double) = PenhorasService.GetValorMaximoParaDescontoPenhora(LimitePenhoraFunc, DescontosObrigatorios, SalarioMinimoNacional, ValorMaximo, ValorObrigatorioDescontoPenhorangiculo)
            Dim ValorDescantar As Double = Arredonda(PenhoraDescontosLimitePenhora.Item2, 2)

            Dim ValorPenhorado As Double = Arredonda(Row.Try("Total", 0.0), 2)

            ' Both sides are rounded to two decimals before the exact comparison, so values that
            ' round to the same cent do not flag, e.g. withheld 600.001 against expected 600.00.
            ' The detail shows the expected amount, not the withheld one.
            If Arredonda(ValorPenhorado, 2) <> ValorDescantar Then
                ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(PKVencimento, PK_Pesspal, Numproc, Nome, Docente, 0, 0, 0, "Valor obrigatório: " & ValorDescantar))
            End If

        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags people whose VencimentoBase in the selected month differs from the previous month's,
    ''' using only vencimentos whose Actividade is not 0. Only people paid in both months are
    ''' compared, so someone new this month or absent this month is never listed.
    ''' </summary>
    Public Function Check_DiferencasVencimentoBase(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)
        Dim UtilService As New GLOBAL_.UtilService

        Dim AnoAnterior As Integer = 0
        Dim MesAnterior As Integer = 0
        ' January rolls back to December of Ano - 1; any other value just subtracts one, so month
        ' 5 gives month 4 of the same year, and a code above 12 such as 21 becomes 20.
        Select Case Mes
            Case 1 : MesAnterior = 12 : AnoAnterior = Ano - 1
            Case Else : MesAnterior = Mes - 1 : AnoAnterior = Ano
        End Select

        'Mes anterior
        Dim Query As String = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & "  "
        ' Grouping by person and VencimentoBase gives one row per distinct base value, with MIN
        ' picking the lowest vencimento key for it; a person paid with two bases in the same month
        ' has two rows.
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        Query &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @AnoAnterior ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @MesAnterior ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Actividade & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & " "
        Dim DT_VencimentosMesAnterior As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("AnoAnterior", AnoAnterior), SQL.Parameter(Of Integer)("MesAnterior", MesAnterior))
        ' Distinct is needed because of the per-base rows above; the loop below goes person by
        ' person over the previous month.
        Dim ListaFuncionarios As List(Of Integer) = DT_VencimentosMesAnterior.ColumnAsList("PK_Pessoal").Distinct.ToList

        'Mes selecionado
        Query = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & "  "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        Query &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " =@Ano ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " =@Mes ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Actividade & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & " "
        Dim DT_VencimentosMesSelecionado As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

        For IndiceFunc As Integer = 0 To ListaFuncionarios.Count - 1
            Dim Rows_VencimentoFuncMesAnterior As DataRow() = DT_VencimentosMesAnterior.Select("PK_Pessoal = " & ListaFuncionarios(IndiceFunc) & "")

            ' Each previous-month base is compared with the first selected-month row only.
            ' Example: previous bases 1500 and 1550, selected month 1550 as its first row: the
            ' 1500 row differs and adds one entry, the 1550 row matches and adds none. Further
            ' selected-month rows are not looked at.
            For Each VencimentoFuncMAnterior As DataRow In Rows_VencimentoFuncMesAnterior
                Dim VencBase_MesAnterior As Double = VencimentoFuncMAnterior.Try("VencimentoBase", 0.0)

                Dim Rows_VencimentoFuncMesSelecionado As DataRow() = DT_VencimentosMesSelecionado.Select("PK_Pessoal = " & ListaFuncionarios(IndiceFunc) & "")
                ' The person has no vencimento with non-zero Actividade in the selected month, so
                ' there is nothing to compare.
                If Rows_VencimentoFuncMesSelecionado Is Nothing OrElse Rows_VencimentoFuncMesSelecionado.Count = 0 Then Continue For

                Dim VencBase_MesSelecionado As Double = Rows_VencimentoFuncMesSelecionado(0).Try("VencimentoBase", 0.0)

                If VencBase_MesAnterior <> VencBase_MesSelecionado Then
                    ' Identifiers come from the selected-month row, so the entry points at this
                    ' month's lowest vencimento key; the detail lists both bases, e.g. previous
                    ' 1500 and current 1550.
                    ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Rows_VencimentoFuncMesSelecionado(0).Try("Pk_Vencimento", 0), Rows_VencimentoFuncMesSelecionado(0).Try("Pk_Pessoal", 0), Rows_VencimentoFuncMesSelecionado(0).Try("Numproc", 0), Rows_VencimentoFuncMesSelecionado(0).Try("Nome", ""), CBool(Trim(Rows_VencimentoFuncMesSelecionado(0).Try("Docente", "")) = "S"), 0, 0, 0, "Mês anterior: " & VencBase_MesAnterior & "; " &
                                                    "Mês atual: " & VencBase_MesSelecionado & ""))
                End If
            Next

        Next


        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags, per person and AnoMesReferencia, social security lines of this month with SinalRemun
    ''' '-' and TipoRemuneracao 'P' whose total exceeds the total of '+' lines of the same type for
    ''' the same person and reference. The '+' totals come from any vencimento of the school in the
    ''' previous or current year, not only this month.
    ''' </summary>
    Public Function Check_DescontoAnulacaoSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' One row per person and reference period; Total sums ValorAbono over the matching lines
        ' and MAX gives the vencimento key that is reported.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= "SUM(" & DALPESSOAL.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & ") AS Total, " & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDescontosSegSocial & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.VencimentosDescontosSegSocial.SinalRemunColumn.QualifiedName & " = '-') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'P') "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & " "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' Both lists feed IN filters of the second query, restricting it to the people and
        ' reference periods just found.
        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.Distinct("Pk_Pessoal").ToList
        Dim ListaAnosMesRefereancia As List(Of String) = DT_Resultados.Distinct(Of String)("AnoMesReferencia").ToList

        Query = "SELECT " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", SUM(" & DALPESSOAL.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & ") AS Total, " & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDescontosSegSocial & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        ' Ano - 1 and Ano are concatenated as integers, so the window is two whole years with no
        ' month bound, and the current month's own '+' lines are included.
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " IN (" & Ano - 1 & ", " & Ano & ")) "
        Query &= "AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.VencimentosDescontosSegSocial.SinalRemunColumn.QualifiedName & " = '+') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'P') "
        Query &= "GROUP BY " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & " "
        ' Person and reference filtering happens in HAVING on grouped columns, so each output row
        ' is one person and one reference period with its summed '+' amount.
        Query &= "HAVING (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaFuncionarios, "") & ") AND (" & DALPESSOAL.VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaAnosMesRefereancia) & ") "
        Dim DT_ValoresAnoAnterior As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        For Each Row As DataRow In DT_Resultados.Rows
            Dim PK_Pessoal As Integer = Row.Try("Pk_Pessoal", 0)
            Dim AnoMes_ValoresAtuais As String = Row.Try("AnoMesReferencia", "")

            ' Person and reference must both match; AnoMes_ValoresAtuais is wrapped in quotes
            ' inside the Select expression so it is compared as text.
            Dim Rows_AnoMesAnterior As DataRow() = DT_ValoresAnoAnterior.Select("FK_Pessoal = " & PK_Pessoal & " AND AnoMesReferencia = '" & AnoMes_ValoresAtuais & "'")
            ' No '+' total exists for that reference, so there is nothing to compare and nothing
            ' is flagged.
            If Rows_AnoMesAnterior Is Nothing OrElse Rows_AnoMesAnterior.Count = 0 Then Continue For

            Dim ValorAnoAtual As Double = Row.Try("Total", 0.0)
            Dim ValorAnoAnterior As Double = Rows_AnoMesAnterior(0).Try("Total", 0.0)

            ' Compared after rounding to cents. Example: current '-' total 120.50 against an
            ' earlier '+' total of 100.00 is flagged with both values; 100.00 against 100.00, or
            ' anything lower, is skipped.
            If Arredonda(ValorAnoAtual, 2) <= Arredonda(ValorAnoAnterior, 2) Then Continue For

            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            Dim ValoresMeses As String = "Mês atual: " & Arredonda(ValorAnoAtual, 2) & "; " &
                                         "Mês anterior: " & Arredonda(ValorAnoAnterior, 2) & ""

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("PKVencimento", 0), PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ValoresMeses))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists each person who has a non-zero abono of TipoAbono 3 or 33 in the month, with the
    ''' summed value; months 6 and 11 are excluded up front and always return an empty list.
    ''' </summary>
    Public Function Check_VencimentosComSFN(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        If Mes = 6 Or Mes = 11 Then Return ListaFeedBackFinal

        ' SUM runs over abono rows of both types together, so the detail shows one combined value
        ' per person, and MAX takes the highest vencimento key as the reference.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= "SUM(" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & ") AS Total "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " IN (3, 33)) AND (" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Dim DT_VencimentosComSFN As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        If DT_VencimentosComSFN.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' No further filtering happens here: each grouped row becomes one entry.
        For Each Row As DataRow In DT_VencimentosComSFN.Rows
            Dim PK_Pessoal As Integer = Row.Try("Pk_Pessoal", 0)
            Dim Total As Double = Row.Try("Total", 0.0)

            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            Dim ValoresMeses As String = "Valor: " & Arredonda(Total, 2) & ""

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("PKVencimento", 0), PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ValoresMeses))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Checks teachers' VencimentoBase against the vencimento the escalão tables give for their
    ''' Indice, only for the year in the outer Case and month codes 1, 21, 2 and 22; for any other
    ''' input the Select Case falls through and the empty list is returned.
    ''' </summary>
    Public Function Check_VencimentosComVencBaseDiferenteIndice(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFinal As New List(Of DTOValidadorDadosFunc)
        Dim Query As String

        Select Case Ano
            Case 2024
                Select Case Mes
                    Case 1, 21, 2, 22

                        ' One row per vencimento of a teacher (Docente 'S') in the school and
                        ' month, with its Indice and VencimentoBase; there is no grouping, so
                        ' several vencimentos of one person are each checked.
                        Query = "SELECT " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
                        Query &= " " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & " "
                        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
                        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & "  "
                        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
                        Dim DT_Vencimentos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
                        If DT_Vencimentos.Rows.Count = 0 Then Return ListaFinal

                        ' Builds the reference table: for each Indice of escalões in groups whose
                        ' Pessoal column is 'D', the largest Vencimento. Its two columns, in this
                        ' order, are what DT_Escaloesopcionais.Rows.Add below relies on.
                        Query = "SELECT " & DALPESSOAL.Escalo.IndiceColumn.QualifiedName & ", MAX(" & DALPESSOAL.Escalo.VencimentoColumn.QualifiedName & ") AS Vencimento "
                        Query &= "FROM " & DALPESSOAL.Tables.GrupoEscalao & " INNER JOIN "
                        Query &= DALPESSOAL.Tables.Escalo & " ON " & DALPESSOAL.GrupoEscalao.Pk_GrupoEscalaoColumn.QualifiedName & " = " & DALPESSOAL.Escalo.IDGrupoEscalaoColumn.QualifiedName & " "
                        Query &= "WHERE (" & DALPESSOAL.GrupoEscalao.PessoalColumn.QualifiedName & " = 'D') "
                        Query &= "GROUP BY " & DALPESSOAL.Escalo.IndiceColumn.QualifiedName & " "
                        ' No parameters are passed because this lookup does not depend on school,
                        ' year or month.
                        Dim DT_Escaloesopcionais As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)

                        ' These five indices are topped up when the escalão tables have no row for
                        ' them; the value comes from GetVencimentoDoIndice_D and is added only
                        ' when greater than 0, so an index it cannot price stays missing and
                        ' teachers on it are skipped below.
                        Dim ListaIndices As New List(Of Integer) From {167, 151, 126, 112, 89}
                        For Each Indice As Integer In ListaIndices
                            Dim Rows_escalao_oficial As DataRow() = DT_Escaloesopcionais.Select("Indice = " & Indice & "")
                            If Rows_escalao_oficial Is Nothing OrElse Rows_escalao_oficial.Count = 0 Then
                                Dim NovoService As New PessoalServiceNew
                                Dim Bruto_Indice_D As Double = NovoService.GetVencimentoDoIndice_D(Indice)
                                If Bruto_Indice_D > 0 Then DT_Escaloesopcionais.Rows.Add(Indice, Bruto_Indice_D)
                            End If
                        Next

                        For Each Row As DataRow In DT_Vencimentos.Rows
                            Dim PK_Pessoal As Integer = Row.Try("Pk_Pessoal", 0)
                            Dim Indice As Integer = Row.Try("Indice", 0)
                            Dim VencimentoBase As Double = Row.Try("VencimentoBase", 0.0)

                            Dim Docente As Boolean = False
                            Dim Numproc As Integer = Row.Try("Numproc", 0)
                            Dim Nome As String = Row.Try("Nome", "")
                            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                            Dim Rows_VencimentoIndice As DataRow() = DT_Escaloesopcionais.Select("Indice = " & Indice & "")
                            ' An Indice with no reference value cannot be judged, so the
                            ' vencimento is not flagged.
                            If Rows_VencimentoIndice Is Nothing OrElse Rows_VencimentoIndice.Count = 0 Then
                                Continue For
                            End If

                            ' Exact Double equality decides a match, and any matching reference
                            ' row is accepted, though the GROUP BY and the conditional top-up
                            ' leave at most one per Indice. Example: Indice 167 with reference
                            ' 2150.00 and base 2150.00 is skipped; base 2100.00 adds an entry
                            ' whose detail reads "Indice: 167 » 2100".
                            Dim VencimentoNormal As Boolean = False
                            For Each EscalaoOficial As DataRow In Rows_VencimentoIndice
                                If VencimentoBase = EscalaoOficial.Try("Vencimento", 0.0) Then VencimentoNormal = True
                            Next
                            If VencimentoNormal Then Continue For

                            Dim AdicionaUserComentario As String = "Indice: " & Indice & " » " & VencimentoBase & ""
                            ListaFinal.Add(New DTOValidadorDadosFunc(Row.Try("PK_Vencimento", 0), PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, AdicionaUserComentario))
                        Next

                End Select

        End Select

        Return ListaFinal
    End Function

    ''' <summary>
    ''' Flags people with non-zero discounts in the month none of which is of TipoDesconto 4 or 12.
    ''' The query starts from an inner join on VencimentosDesconto, so someone with no non-zero
    ''' discount at all is never listed.
    ''' </summary>
    Public Function Check_VencimentosSemCGAouSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' One row per person and discount type present; MAX gives a vencimento key per type, so
        ' one person may carry different keys across rows.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.Distinct("PK_Pessoal").ToList

        For Each PK_Pessoal As Integer In ListaFuncionarios
            Dim Docente As Boolean = False
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim PKVencimento As Integer = 0
            Dim ListaDescontos As List(Of Integer) = New List(Of Integer)

            Dim Rows As DataRow() = DT_Resultados.Select("PK_Pessoal = " & PK_Pessoal & "")
            ' Collects every discount type of the person; the identity fields are overwritten on
            ' each row, so the entry keeps the values of the last row Select returned, including
            ' that row's vencimento key.
            For Each Row As DataRow In Rows
                ListaDescontos.Add(Row.Try("TipoDesconto", 0))

                Docente = False
                Numproc = Row.Try("Numproc", 0)
                Nome = Row.Try("Nome", "")
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True
                PKVencimento = Row.Try("PKVencimento", 0)
            Next

            ' Example: types {1, 4} skip the person; types {1, 7} add an entry with empty detail
            ' text.
            If ListaDescontos.Contains(4) OrElse ListaDescontos.Contains(12) Then Continue For
            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(PKVencimento, PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags people with a non-zero TipoDesconto 4 discount in the month who have a
    ''' PessoalTempoServico row for the relevant school year whose three HorarioFonteFinanc columns
    ''' add up to fewer than 22. People with no such row are not flagged.
    ''' </summary>
    Public Function Check_VencimentosCGASemHorarioCompleto(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 4) AND (" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.ColumnAsList("PK_Pessoal")

        Dim AnoPesquisaTempoServico As String = ""

        ' Builds the AnoDescricao IN list: the plain year and a "year/yy" text whose yy is
        ' characters 3 and 4 of a four-digit year. From month 9 on the pair is Ano and
        ' Ano/(Ano+1); earlier months use Ano and (Ano-1)/Ano, so a year written NN30 gives
        ' ('NN30', 'NN30/31') in month 10 and ('NN30', 'NN29/30') in month 3.
        Select Case Mes
            Case 9, 10, 11, 12
                AnoPesquisaTempoServico = "('" & Ano & "', '" & Ano & "/" & Mid(CStr(Ano + 1), 3, 2) & "')"
            Case Else
                AnoPesquisaTempoServico = "('" & Ano & "', '" & Ano - 1 & "/" & Mid(CStr(Ano), 3, 2) & "')"
        End Select

        Query = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
        Query &= "FROM " & DALPESSOAL.Tables.PessoalTempoServico & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        Query &= "WHERE (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaFuncionarios, "") & ") AND (" & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & " IN " & AnoPesquisaTempoServico & ") "
        ' The three horário columns are added per tempo de serviço row, so one row under 22 is
        ' enough to list the person even if another row reaches 22. A NULL in any of the three
        ' makes the sum NULL, so that row never qualifies.
        Query &= "AND (" & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc111Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc123Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc242Column.QualifiedName & ") < 22 "
        Query &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
        Query &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome
        ' Person keys and the year list are written into the SQL text, so no parameters are
        ' passed.
        Dim DT_TempoServico As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
        Dim ListaFuncionariosFinal As List(Of Integer) = DT_TempoServico.Distinct("PK_Pessoal").ToList

        ' Output follows the first query's rows; the ORDER BY Nome of the second query does not
        ' affect it, since that result only supplies the keys tested with Contains.
        For Each Row As DataRow In DT_Resultados.Rows
            Dim PK_Pessoal As Integer = Row.Try("Pk_Pessoal", 0)
            If Not ListaFuncionariosFinal.Contains(PK_Pessoal) Then Continue For

            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("PKVencimento", 0), PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags people in the previous month's CGA file with CodigoSituacao '01', '31' or '32' whose
    ''' Cf is absent from the selected month's file for the same school. Both queries run on the
    ''' Plataforma connection, not the Pessoal provider used by the other checks here.
    ''' </summary>
    Public Function Check_FicheiroCGAMenosFuncionariosQueMesAnterior(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim UtilService As New GLOBAL_.UtilService

        'Mes selecionado
        Dim Query As String = "SELECT DISTINCT " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "
        ' Only distinct Cf values are needed here, because months are matched on Cf rather than on
        ' the person key.
        Query &= "FROM " & DALPESSOAL.Tables.FicheiroCGAValore & " INNER JOIN " & DALPESSOAL.Tables.FicheiroCGA & " ON " & DALPESSOAL.FicheiroCGAValore.Fk_FicheiroCGAColumn.QualifiedName & " = " & DALPESSOAL.FicheiroCGA.Pk_FicheiroCGAColumn.QualifiedName & " "
        Query &= "INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.FicheiroCGAValore.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.FicheiroCGA.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.FicheiroCGA.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.FicheiroCGA.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Dim DT_MesSelecionado As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Plataforma, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        ' If the selected month has no CGA file rows at all, nothing is reported, even when the
        ' previous month had people.
        If DT_MesSelecionado.Rows.Count = 0 Then Return ListaFeedBackFinal

        'Mes anterior
        Dim AnoMesAnterior As Integer = Ano
        ' AnoVencimentoAnterior holds the previous month number; January moves to month 12 of Ano
        ' - 1, and any other value is simply decremented.
        Dim AnoVencimentoAnterior As Integer = Mes - 1
        If Mes = 1 Then AnoMesAnterior = Ano - 1 : AnoVencimentoAnterior = 12

        Query = "SELECT DISTINCT " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.FicheiroCGAValore & " INNER JOIN " & DALPESSOAL.Tables.FicheiroCGA & " ON " & DALPESSOAL.FicheiroCGAValore.Fk_FicheiroCGAColumn.QualifiedName & " = " & DALPESSOAL.FicheiroCGA.Pk_FicheiroCGAColumn.QualifiedName & " "
        Query &= "INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.FicheiroCGAValore.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.FicheiroCGA.AnoColumn.QualifiedName & " = @AnoAnterior) AND (" & DALPESSOAL.FicheiroCGA.MesColumn.QualifiedName & " = @MesAnterior) AND (" & DALPESSOAL.FicheiroCGA.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.FicheiroCGAValore.CodigoSituacaoColumn.QualifiedName & " IN ('01', '31', '32')) "
        Dim DT_MesAnterior As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Plataforma, Query, SQL.Parameter(Of Integer)("AnoAnterior", AnoMesAnterior), SQL.Parameter(Of Integer)("MesAnterior", AnoVencimentoAnterior), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        For Each Row As DataRow In DT_MesAnterior.Rows
            Dim CF As Integer = Row.Try("CF", 0)
            ' Cf is compared as a number: it is read as Integer with 0 as fallback and placed
            ' unquoted in the Select expression.
            Dim RowsMesSelecionado As DataRow() = DT_MesSelecionado.Select("Cf = " & CF & "")
            If RowsMesSelecionado.Length > 0 Then Continue For

            Dim PK_Pessoal As Integer = Row.Try("PK_Pessoal", 0)
            Dim Numproc As Integer = Row.Try("NUMPROC", 0)
            Dim Nome As String = Row.Try("Nome", "")

            Dim Docente As Boolean = False
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ' No vencimento key is attached because the check works from CGA file lines; the entry
            ' identifies only the person.
            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(0, PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags people whose ADSE discount lines for this same month total less Remuneracao than
    ''' VencimentoHorario. Lines whose AnoDesconto and MesDesconto name another month are excluded
    ''' by the WHERE, so a vencimento with only such lines is not compared.
    ''' </summary>
    Public Function Check_RemunADSEDiferenteVencimentoBase(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)
        Dim UtilService As New GLOBAL_.UtilService

        Dim Query As String = "SELECT MIN(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDescontosADSE & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & _
                 " = " & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.Fk_Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola ) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano ) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes ) AND (" & DALPESSOAL.VencimentosDescontosADSE.AnoDescontoColumn.QualifiedName & " = @Ano )  AND (" & DALPESSOAL.VencimentosDescontosADSE.MesDescontoColumn.QualifiedName & " = @Mes) "
        ' Grouping also by VencimentoHorario splits a person with two different values into two
        ' rows, each compared separately.
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoHorarioColumn.QualifiedName & " "
        ' Both sums run over the joined ADSE lines, so VencimentoHorario counts once per line.
        ' Example: VencimentoHorario 1000 with two lines of Remuneracao 600 compares 2000 with
        ' 1200 and flags nothing; with a single line of 900 it compares 1000 with 900 and flags
        ' the person.
        Query &= "HAVING (SUM(" & DALPESSOAL.Vencimento.VencimentoHorarioColumn.QualifiedName & ") > SUM(" & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoColumn.QualifiedName & "))"
        Dim DT_RemuneracoesADSE As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

        For Each Row As DataRow In DT_RemuneracoesADSE.Rows
            Dim PKVencimento As Integer = 0
            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            ' Columns are read with explicit DBNull checks; a null identity column leaves its
            ' default of 0 or empty text.
            If Row("Pk_Vencimento") IsNot DBNull.Value Then PKVencimento = Row("Pk_Vencimento")
            If Row("Pk_Pessoal") IsNot DBNull.Value Then PK_Pessoal = Row("Pk_Pessoal")
            If Row("Numproc") IsNot DBNull.Value Then Numproc = Row("Numproc")
            If Row("Nome") IsNot DBNull.Value Then Nome = Row("Nome")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(PKVencimento, PK_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Builds the bank transfer file for the month through BancosService and flags each line whose
    ''' employee BIC/SWIFT fails CheckBicSwiftValido, with that code in the detail.
    ''' </summary>
    Public Function Check_FicheiroBancoSwiftInvalido(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim BancosService As New BancosService
        Dim ListaBancos As Dictionary(Of String, String) = BancosService.DaListaBancos
        Dim FicheiroBanco As DTOFicheiroBanco = BancosService.DaFicheiroBanco(IDEscola, Ano, Mes, True, ListaBancos, "Validador")

        For Each Vencimento As DTOLinhaFicheiroBanco In FicheiroBanco.Lista_Vencimentos

            If BancosService.CheckBicSwiftValido(Vencimento._BICSWIFTFuncionario) Then Continue For

            ' The file line does not carry the Docente flag, so the Pessoal record is loaded by
            ' key for each flagged line; lines that pass cause no load.
            Dim Pessoal As New DALPESSOAL.Pessoal(Vencimento.FK_Pessoal)
            Dim Docente As Boolean = CBool(Trim(Pessoal.Docente) = "S")
            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(0, Vencimento.FK_Pessoal, Vencimento.Numero_Processo, Vencimento.Nome_Funcionario, Docente, 0, 0, 0, "SWIFT: " & Vencimento._BICSWIFTFuncionario))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' For each funding source with a folha de vencimentos this month, recomputes amounts through
    ''' CalculaFolhasEntPatronalSSParcias from SS and CGA lines, once with rubric D360 and once with
    ''' ND490. Returns one DTOFolhaVencimentos per funding source where any activity value comes out
    ''' negative.
    ''' </summary>
    Public Function Check_FolhasVencSS_AA_Negativos(IDEscola As Integer, Ano As Integer, Mes As Integer, NIFEscola As String) As List(Of DTOFolhaVencimentos)
        Dim ListaFeedBackFinal As New List(Of DTOFolhaVencimentos)

        Dim UtilVencFolhas As New UtilVencimentosFolhas
        Dim UtilVencService As New UtilVencimentosService

        ' Only the list of funding sources is read here; with none, there is nothing to recompute.
        Dim Query As String = "SELECT FonteFinanciamento FROM FolhasVencimentos WHERE (FK_Escola = @IDEscola) AND (Ano = @Ano) AND (Mes = @Mes) ORDER BY FonteFinanciamento"
        Dim DT_ListaFF As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))
        If DT_ListaFF.Rows.Count = 0 Then Return ListaFeedBackFinal

        Dim ListaFFs As List(Of Integer) = DT_ListaFF.Distinct("FonteFinanciamento")

        ' The fixed activity codes are wrapped in a DataSet, the type
        ' CalculaFolhasEntPatronalSSParcias takes; the same DataSet is reused for every funding
        ' source and both calls.
        Dim DT_ListaActividades = New DataTable
        DT_ListaActividades.Columns.Add("Actividade", GetType(Integer))
        DT_ListaActividades.Rows.Add(190)
        DT_ListaActividades.Rows.Add(191)
        DT_ListaActividades.Rows.Add(192)
        DT_ListaActividades.Rows.Add(197)
        DT_ListaActividades.Rows.Add(198)
        DT_ListaActividades.Rows.Add(199)
        DT_ListaActividades.Rows.Add(957)

        Dim DS_ListaActividades As New DataSet
        DS_ListaActividades.Tables.Add(DT_ListaActividades)

        For Each FF As Integer In ListaFFs.OrderBy(Function(x) x)
            ' Reset per funding source, so each source gets its own result object, created only
            ' once something negative is found.
            Dim FolhaVencFeedBack As DTOFolhaVencimentos = Nothing

            ' CGA lines of this school, month and funding source, limited to vencimentos with
            ' non-zero TaxaEntidadeSS and to lines with a DataEfeito.
            Dim DT_ValoresCGA As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito,
                                                                DALPESSOAL.VencimentosDescontosCGA.Columns.Remuneracao,
                                                                DALPESSOAL.Vencimento.Columns.Actividade,
                                                                DALPESSOAL.Pessoal.Columns.Docente,
                                                                DALPESSOAL.Vencimento.Columns.TaxaEntidadeSS
                                                                ).From(DALPESSOAL.Vencimento.Schema) _
                                                                .InnerJoin(DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                                .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                                .Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                                .And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                                .And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                                .And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                                                                .And(DALPESSOAL.Vencimento.Columns.TaxaEntidadeSS).IsNotEqualTo(0) _
                                                                .And(DALPESSOAL.VencimentosDescontosCGA.Columns.DataEfeito).IsNotNull() _
                                                                .ExecuteDataSet

            ' Social security lines for the same scope, limited to non-zero ValorAbono and a
            ' non-null AnoMesReferencia; unlike the CGA query, TaxaEntidadeSS is selected but not
            ' filtered.
            Dim DT_ValoresSS As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.VencimentosDescontosSegSocial.Columns.AnoMesReferencia,
                                                               DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorAbono,
                                                               DALPESSOAL.VencimentosDescontosSegSocial.Columns.SinalDias,
                                                               DALPESSOAL.Vencimento.Columns.Actividade,
                                                               DALPESSOAL.Pessoal.Columns.Docente,
                                                               DALPESSOAL.Vencimento.Columns.TaxaEntidadeSS
                                                               ).From(DALPESSOAL.Vencimento.Schema) _
                                                               .InnerJoin(DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                               .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                               .Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                               .And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                               .And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                               .And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                                                               .And(DALPESSOAL.VencimentosDescontosSegSocial.Columns.ValorAbono).IsNotEqualTo(0) _
                                                               .And(DALPESSOAL.VencimentosDescontosSegSocial.Columns.AnoMesReferencia).IsNotNull() _
                                                               .ExecuteDataSet

            ' First pass: "S" with the D360 rubric id and last boolean False. The test below also
            ' checks Activ519_Valor, a code not in DS_ListaActividades, so a negative value there
            ' is reported too.
            Dim FolhasEntidPatronal As DTOFolhaVencDescrRubricas = UtilVencFolhas.CalculaFolhasEntPatronalSSParcias(DS_ListaActividades, DT_ValoresSS, DT_ValoresCGA, Ano,
                                                                                                                   "S", UtilVencService.DaIDRubricaPeloCodigoInterno("D360"), True, False, NIFEscola)
            If FolhasEntidPatronal IsNot Nothing AndAlso (FolhasEntidPatronal.Activ190_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ191_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ192_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ197_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ198_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ199_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ957_Valor < 0 OrElse
                                                          FolhasEntidPatronal.Activ519_Valor < 0) Then
                ' Created lazily with a single descrição titled "SS Anos Anteriores"; both passes
                ' append their rubric result to that same descrição at index 0.
                If FolhaVencFeedBack Is Nothing Then FolhaVencFeedBack = New DTOFolhaVencimentos(0, Ano, Mes, FF, False, {New DTOFolhaVencimentosDescricao(0, 0, "SS Anos Anteriores", False, False, True, FF, 0, "", New List(Of DTOFolhaVencDescrRubricas), False)}.ToList)
                FolhaVencFeedBack.FolhaVenc_Descricao(0).FolhaVencDescr_Rubricas.Add(FolhasEntidPatronal)
            End If

            ' Second pass: "N" with the ND490 rubric id and last boolean True. If both passes have
            ' negative values, the funding source's entry holds two rubric results.
            Dim FolhasEntidPatronalND490 As DTOFolhaVencDescrRubricas = UtilVencFolhas.CalculaFolhasEntPatronalSSParcias(DS_ListaActividades, DT_ValoresSS, DT_ValoresCGA, Ano,
                                                                                                                          "N",
                                                                                                                            UtilVencService.DaIDRubricaPeloCodigoInterno("ND490"),
                                                                                                                            True,
                                                                                                                            True,
                                                                                                                            NIFEscola)
            If FolhasEntidPatronalND490 IsNot Nothing AndAlso (FolhasEntidPatronalND490.Activ190_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ191_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ192_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ197_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ198_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ199_Valor < 0 OrElse
                                                               FolhasEntidPatronalND490.Activ957_Valor < 0 OrElse
                                                              FolhasEntidPatronalND490.Activ519_Valor < 0) Then
                If FolhaVencFeedBack Is Nothing Then FolhaVencFeedBack = New DTOFolhaVencimentos(0, Ano, Mes, FF, False, {New DTOFolhaVencimentosDescricao(0, 0, "SS Anos Anteriores", False, False, True, FF, 0, "", New List(Of DTOFolhaVencDescrRubricas), False)}.ToList)
                FolhaVencFeedBack.FolhaVenc_Descricao(0).FolhaVencDescr_Rubricas.Add(FolhasEntidPatronalND490)
            End If

            ' Only funding sources with at least one negative result are returned, in ascending
            ' order of funding source number.
            If FolhaVencFeedBack IsNot Nothing Then ListaFeedBackFinal.Add(FolhaVencFeedBack)
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists people with a vencimento that in this month has a non-zero TipoDesconto 4 discount, a
    ''' non-zero abono of TipoAbono 18 and Fk_Vinculo 3, 4 or 6. Both the discount and the abono
    ''' joins hang off Vencimento, so all conditions hold on the same vencimento.
    ''' </summary>
    Public Function Check_VencimentosContratados_CGA_Parentalidade(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN  "
        Query &= DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 4) "
        Query &= "AND (" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " = 18) AND (" & DALPESSOAL.Vencimento.Fk_VinculoColumn.QualifiedName & " IN (3, 4, 6)) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query,
            SQL.Parameter(Of Integer)("Ano", Ano),
            SQL.Parameter(Of Integer)("Mes", Mes),
            SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' Grouping by person means Select returns one row per person, so the nested loop adds one
        ' entry per person with the highest matching vencimento key. Docente is passed as 1 or 0
        ' and the three numeric slots as Nothing.
        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.Distinct("PK_Pessoal").ToList

        For Each PK_Pessoal As Integer In ListaFuncionarios
            Dim Rows As DataRow() = DT_Resultados.Select("PK_Pessoal = " & PK_Pessoal & "")

            For Each Row As DataRow In Rows
                ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("PKVencimento", 0), PK_Pessoal, Row.Try("Numproc", 0), Row.Try("Nome", ""), If(Trim(Row.Try("Docente", "")) = "S", 1, 0), Nothing, Nothing, Nothing, ""))
            Next

        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists vencimentos whose VencimentosBaseRetroactivos lines show an IRSDiferenca other than 0
    ''' and above TosybeNiaactivoMes, shown as Valor Retroativo. One entry is produced per
    ''' vencimento, with one detail line per retroactive row.
    ''' </summary>
    Public Function Check_RetroativosRP_IRSSuperiorAoRetroativo(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT PK_Vencimento, PK_Pessoal, Numproc, Pessoal.Docente, Vencimentos.Nome, VencimentosBaseRetroactivos.Mes, TosybeNiaactivoMes, IRSDescontado, IRSADescontar, IRSDiferenca "
        Query &= "FROM VencimentosBaseRetroactivos inner join "
        Query &= "VencimentosBase on PK_VencimentoBase = FK_VencimentoBase inner join "
        Query &= "Vencimentos on PK_Vencimento = FK_Vencimento inner join "
        Query &= "Pessoal on PK_Pessoal = FK_Pessoal "
        ' Mes is qualified with Vencimentos here, while the selected
        ' VencimentosBaseRetroactivos.Mes is the retroactive month shown in the detail.
        Query &= "where (Vencimentos.FK_Escola = @IDEscola) AND (Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (IRSDiferenca > TosybeNiaactivoMes) AND (IRSDiferenca <> 0) "
        Query &= "order by Vencimentos.Nome "
        Dim DT_Vencimentos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query,
            SQL.Parameter(Of Integer)("Ano", Ano),
            SQL.Parameter(Of Integer)("Mes", Mes),
            SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Vencimentos.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' Distinct vencimento keys drive the grouping: rows of one vencimento are gathered with
        ' Select and merged into a single entry.
        Dim ListaVencimentos As List(Of Integer) = DT_Vencimentos.ColumnAsList("PK_Vencimento").Distinct.ToList

        For Each PK_Vencimento As Integer In ListaVencimentos
            Dim ListaFecbackMeses As New List(Of String)
            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            Dim Rows As DataRow() = DT_Vencimentos.Select("PK_Vencimento = " & PK_Vencimento & "")

            ' Example: two rows with Mes 3 and 4 produce two lines starting "Mês: 3; Valor
            ' Retroativo: …" and "Mês: 4; …", joined with vbNewLine. The person fields are
            ' reassigned on every row and keep the last row's values, all from the same
            ' vencimento.
            For Each Row As DataRow In Rows
                Dim FeedBackLine As String = "Mês: " & Row.Try("Mes", 0) & "; " &
                                             "Valor Retroativo: " & Row.Try("TosybeNiaactivoMes", 0.0) & "; " &
                                             "IRS Descontado: " & Row.Try("IRSDescontado", 0.0) & "; " &
                                             "IRS a Descontar: " & Row.Try("IRSADescontar", 0.0) & "; " &
                                             "IRS Diferença: " & Row.Try("IRSDiferenca", 0.0) & ""
                ListaFecbackMeses.Add(FeedBackLine)
                PK_Pessoal = Row.Try("PK_Pessoal", 0)
                Numproc = Row.Try("Numproc", 0)
                Nome = Row.Try("Nome", "")
                ' If(…, 1, 0) yields an Integer that is converted to the Boolean Docente, so 1
                ' becomes True.
                Docente = If(Trim(Row.Try("Docente", "")) = "S", 1, 0)
            Next

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, Nothing, Nothing, Nothing, String.Join(vbNewLine, ListaFecbackMeses)))
        Next
        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags vencimentos with a non-zero total of abonos of TipoAbono 44 or 45 that have social
    ''' security lines, none of them with TipoRemuneracao 'B'. Vencimentos with no social security
    ''' lines at all are not flagged.
    ''' </summary>
    Public Function Check_DescontosSSSemCodigo_B(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' Grouped by person and rubric Designacao, so one person can yield several rows and
        ' entries, one per rubric name; MAX gives the vencimento key used for the lookups below.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= "SUM(" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & ") AS Total, " & DALPESSOAL.TabelaRubrica.DesignacaoColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " IN (44, 45)) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.TabelaRubrica.DesignacaoColumn.QualifiedName & " "
        Query &= "HAVING SUM(" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & ") <> 0 "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' Two narrowing queries follow: first the vencimentos with any social security line, then
        ' among those the ones with a 'B' line. Example: keys 10, 11 and 12; lines exist for 10
        ' and 11, a 'B' line only for 10: key 11 is flagged, 10 passes and 12 is skipped.
        Dim ListaVencimentosSemDesconto As List(Of Integer) = DT_Resultados.Distinct("PKVencimento").ToList
        Query = "SELECT " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
        Query &= "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaVencimentosSemDesconto, "") & ") "
        Query &= "GROUP BY " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        Dim DT_Descontos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)

        Dim ListaVencimentosSemDescontoComDesconto As List(Of Integer) = DT_Descontos.Distinct("Fk_Vencimento").ToList
        ' No vencimento has social security lines, so none can lack a 'B' line.
        If ListaVencimentosSemDescontoComDesconto.Count = 0 Then Return ListaFeedBackFinal

        Query = "SELECT " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
        Query &= "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaVencimentosSemDescontoComDesconto, "") & ") AND (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'B') "
        Query &= "GROUP BY " & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        Dim DT_DescontoTipoB As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)

        For Each Row As DataRow In DT_Resultados.Rows
            Dim PKVencimento As Integer = Row.Try("PKVencimento", 0)
            If Not ListaVencimentosSemDescontoComDesconto.Contains(PKVencimento) Then Continue For

            Dim Rows_DescontoB As DataRow() = DT_DescontoTipoB.Select("Fk_Vencimento = " & PKVencimento & "")
            If Rows_DescontoB Is Nothing OrElse Rows_DescontoB.Count = 0 Then
                Dim Docente As Boolean = False
                Dim Numproc As Integer = Row.Try("Numproc", 0)
                Dim Nome As String = Row.Try("Nome", "")
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                ' Detail is the rubric name followed by ": " and its total rounded to two
                ' decimals.
                Dim ValoresMeses As String = Row.Try("Designacao", "") & ": " & Arredonda(Row.Try("Total", 0.0), 2)

                ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("PKVencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, ValoresMeses))
            End If
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags people with a non-zero TipoDesconto 4 discount this month who had a lower Indice on
    ''' some vencimento last month and whose latest escalão change in PessoalEscalo is on or after
    ''' the fixed cut-off date built before the loop.
    ''' </summary>
    Public Function Check_DescontosCGA_Fev_2025(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        ' Per person, MAX of Indice over the matching vencimentos is taken as the current index,
        ' and MAX also gives the vencimento key reported.
        Dim Query As String = "SELECT MAX(" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PKVencimento, " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        Query &= "MAX(" & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ") AS Indice "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        Query &= DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " INNER JOIN "
        Query &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        Query &= "AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " = 4) AND (" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
        Query &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        Dim ListaFuncionarios As List(Of Integer) = DT_Resultados.ColumnAsList("PK_Pessoal")

        ' All vencimentos of the school in the previous month, ungrouped, with person and Indice;
        ' this is not restricted to the people found above.
        Query = "SELECT " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & " "
        Query &= "FROM " & DALPESSOAL.Tables.Vencimento & " "
        Query &= "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
        ' The previous month is taken as Mes - 1 in the same year; January uses December of the
        ' year before.
        Dim DT_MesAnterior As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", If(Mes = 1, Ano - 1, Ano)), SQL.Parameter(Of Integer)("Mes", If(Mes = 1, 12, Mes - 1)), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        ' Latest DataAlteracao per person from PessoalEscalo, only for the people found above;
        ' keys are written into the SQL text, so no parameters are passed.
        Query = "SELECT " & DALPESSOAL.PessoalEscalo.IDFuncionarioColumn.QualifiedName & ", MAX(" & DALPESSOAL.PessoalEscalo.DataAlteracaoColumn.QualifiedName & ") AS DataEscalao "
        Query &= "FROM " & DALPESSOAL.Tables.PessoalEscalo & " "
        Query &= "WHERE (" & DALPESSOAL.PessoalEscalo.IDFuncionarioColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaFuncionarios, "") & ") "
        Query &= "GROUP BY " & DALPESSOAL.PessoalEscalo.IDFuncionarioColumn.QualifiedName & " "
        Dim DT_FuncSEscalao As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)

        Dim DataMudancaEscalao As New Date(2025, 1, 1)
        For Each RowFunc As DataRow In DT_Resultados.Rows
            Dim PK_Pessoal As Integer = RowFunc.Try("PK_Pessoal", 0)
            Dim IndiceDescontoCGA As Integer = RowFunc.Try("Indice", 0)

            ' Example: current Indice 167 and a previous-month vencimento with Indice 151 gives a
            ' match; a previous month at 167 or above, or no vencimento last month, skips the
            ' person.
            Dim Rows_MesAnterior As DataRow() = DT_MesAnterior.Select("FK_Pessoal = " & PK_Pessoal & " AND Indice < " & IndiceDescontoCGA & "")
            If Rows_MesAnterior.Length <= 0 Then Continue For

            Dim Rows_FuncSEscalao As DataRow() = DT_FuncSEscalao.Select("IDFuncionario = " & PK_Pessoal & "")
            ' A person with no escalão history is skipped. The Try fallback date is before the
            ' cut-off, so a row where it applies is skipped too; a change on the cut-off day
            ' itself passes, since only date parts are compared with <.
            If Rows_FuncSEscalao Is Nothing OrElse Rows_FuncSEscalao.Count = 0 Then Continue For
            If Rows_FuncSEscalao(0).Try("DataEscalao", New Date(1900, 1, 1)).Date < DataMudancaEscalao.Date Then Continue For

            Dim Docente As Boolean = False
            Dim Numproc As Integer = RowFunc.Try("Numproc", 0)
            Dim Nome As String = RowFunc.Try("Nome", "")
            If RowFunc("Docente") IsNot DBNull.Value Then If Trim(RowFunc("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(RowFunc.Try("PKVencimento", 0), RowFunc.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, "Verificar descontos da CGA"))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Flags vencimentos of the month that pay doença absences dated two or more calendar months
    ''' before the vencimento month. Nothing runs for a year below the one tested or for month
    ''' values above 12.
    ''' </summary>
    Public Function Check_FaltasEmVencimentoAntes2Meses(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        If Ano < 2025 OrElse Mes > 12 Then Return ListaFeedBackFinal

        Dim Query As String = "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE "
        Query &= "FROM Vencimentos INNER JOIN "
        Query &= "VencimentosDoencaFaltas ON Vencimentos.PK_Vencimento = VencimentosDoencaFaltas.FK_Vencimento INNER JOIN "
        Query &= "FaltasFuncionarios ON VencimentosDoencaFaltas.FK_FaltaFuncionario = FaltasFuncionarios.PK_FaltaFuncionario INNER JOIN "
        Query &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        ' The month start is built as text YYYYMM01, padding months under 10 with '0', and cast to
        ' DATETIME. DATEDIFF(month) counts month boundaries crossed, so for month 5 an absence on
        ' any day of month 3 gives 2 and is listed, while one in month 4 gives 1 and is not.
        Query &= "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (DATEDIFF(month, FaltasFuncionarios.Data_Falta, CAST(CAST(Vencimentos.Ano AS VARCHAR(50)) + CASE WHEN (mes < 10) "
        Query &= "THEN '0' ELSE '' END + CAST(Vencimentos.Mes AS VARCHAR(50)) + '01' AS DATETIME)) >= 2) AND (Vencimentos.FK_Escola = @IDEscola) "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        ' DISTINCT leaves one row per vencimento, so a vencimento with several old absences
        ' produces a single entry.
        For Each Row As DataRow In DT_Resultados.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, "Verificar faltas da rubrica de Doença"))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Checks that each RequisicaoFundos rubric of TipoAbono 16 with a non-zero amount is backed by
    ''' folhas de vencimentos, and that the folhas' amounts equal the sum of the per-employee abonos
    ''' behind them. Entries carry NumeroRequisicao in the Nome slot and no person or vencimento
    ''' key; years below the one tested return empty.
    ''' </summary>
    Public Function Check_OutrasPensoesSemListaDeFuncionarios(IDEscola As Integer, Ano As Integer, Mes As Integer, NIFEscola As String) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        If Ano < 2025 Then Return ListaFeedBackFinal

        Dim Query As String = "SELECT RequisicaoFundos.Mes, RequisicaoFundos.FonteFinanciamento, RequisicaoFundos.NumeroRequisicao, RequisicaoFundosRubricas.FK_Rubrica, RequisicaoFundosRubricas.Activ190Valor, RequisicaoFundosRubricas.Activ191Valor, "
        Query &= "RequisicaoFundosRubricas.Activ192Valor, RequisicaoFundosRubricas.Activ197Valor, RequisicaoFundosRubricas.Activ198Valor, RequisicaoFundosRubricas.Activ199Valor, RequisicaoFundosRubricas.Activ957Valor, RequisicaoFundosRubricas.Activ519Valor "
        Query &= "FROM RequisicaoFundos INNER JOIN "
        Query &= "RequisicaoFundosRubricas ON RequisicaoFundos.PK_RequisicaoFundos = RequisicaoFundosRubricas.FK_RequisicaoFundos INNER JOIN "
        Query &= "TabelaRubricas ON RequisicaoFundosRubricas.FK_Rubrica = TabelaRubricas.Pk_TabelaRubrica "
        ' Month codes are built by prefixing digits to Mes as text, so Mes 3 gives IN (3, 23, 33,
        ' 43, 53, 63). Requests with DeletedOn set are excluded.
        Query &= "WHERE (RequisicaoFundos.FK_Escola = @IDEscola) AND (RequisicaoFundos.DeletedOn IS NULL) AND (RequisicaoFundos.Ano = @Ano) AND (RequisicaoFundos.Mes IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & ", 5" & Mes & ", 6" & Mes & ")) AND (TabelaRubricas.TipoAbono = 16) "
        Dim DT_ListaReqFundos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_ListaReqFundos.Rows.Count = 0 Then Return ListaFeedBackFinal

        Dim UtilVencService As New UtilVencimentosFolhas
        Dim UtilVencimentosNew As New UtilVencimentosNew

        For Each Row As DataRow In DT_ListaReqFundos.Rows
            ' The eight activity columns are summed, and a request rubric totalling 0 is not
            ' checked. Mes_Requisicao keeps the matched code, e.g. 23, which then selects folhas
            ' of the same code.
            Dim TotalAbono As Double = Row.Try("Activ190Valor", 0.0) + Row.Try("Activ191Valor", 0.0) + Row.Try("Activ192Valor", 0.0) + Row.Try("Activ197Valor", 0.0) + Row.Try("Activ198Valor", 0.0) + Row.Try("Activ199Valor", 0.0) + Row.Try("Activ957Valor", 0.0) + Row.Try("Activ519Valor", 0.0)

            If TotalAbono = 0 Then Continue For

            Dim Mes_Requisicao As Integer = Row.Try("Mes", 0)
            Dim Fonte_Financiamento As Integer = Row.Try("FonteFinanciamento", 0)
            Dim PK_Rubrica As Integer = Row.Try("FK_Rubrica", 0)

            Query = "SELECT FolhasVencimentosDescricaoRubricas.Activ190Valor, FolhasVencimentosDescricaoRubricas.Activ191Valor, FolhasVencimentosDescricaoRubricas.Activ192Valor, FolhasVencimentosDescricaoRubricas.Activ197Valor, "
            Query &= "FolhasVencimentosDescricaoRubricas.Activ198Valor, FolhasVencimentosDescricaoRubricas.Activ199Valor, FolhasVencimentosDescricaoRubricas.Activ957Valor, FolhasVencimentosDescricaoRubricas.Activ519Valor, FolhasVencimentosDescricaoRubricas.PK_FolhasVencimentosDescricaoRubricas, "
            Query &= "FolhasVencimentos.FolhaVencimentosUnica, FolhasVencimentosDescricao.FK_Vinculo "
            Query &= "FROM FolhasVencimentos INNER JOIN "
            Query &= "FolhasVencimentosDescricao ON FolhasVencimentos.PK_FolhasVencimentos = FolhasVencimentosDescricao.FK_FolhaVencimentos INNER JOIN "
            Query &= "FolhasVencimentosDescricaoRubricas ON FolhasVencimentosDescricao.PK_FolhasVencimentosDescricao = FolhasVencimentosDescricaoRubricas.FK_FolhaVencimentosDescricao "
            Query &= "WHERE (FolhasVencimentos.FK_Escola = @IDEscola) AND (FolhasVencimentos.Ano = @Ano) AND (FolhasVencimentos.Mes = @MesR) AND (FolhasVencimentos.FonteFinanciamento = @FF) "
            Query &= "And (FolhasVencimentosDescricaoRubricas.FK_Rubrica = @FKRubrica) "
            ' One folha query runs per request rubric row, filtered by year, month code, funding
            ' source and rubric.
            Dim DT_Folhas As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("MesR", Mes_Requisicao), SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                                               SQL.Parameter(Of Integer)("FF", Fonte_Financiamento), SQL.Parameter(Of Integer)("FKRubrica", PK_Rubrica))

            Dim TotalAbono_REFolhas As Double = 0
            Dim TotalAbono_Funcionarios As Double = 0

            For Each Row_Folha As DataRow In DT_Folhas.Rows
                ' For each folha line the per-employee abonos come from
                ' GetValoresAbonosFolhaVencimentosComFuncionarios for the line's Fk_Vinculo and
                ' FolhaVencimentosUnica, plus the extra entries linked to the line's key; their
                ' Valor_Abono values are summed against the line's activity totals.
                Dim ListaAbonosFolhas As List(Of DTOVencimentoAbono) = UtilVencService.GetValoresAbonosFolhaVencimentosComFuncionarios(IDEscola, Ano, Mes_Requisicao, Fonte_Financiamento, Row_Folha.Try("FK_Vinculo", 0), Row_Folha.Try("FolhaVencimentosUnica", False), PK_Rubrica, False, False, False, True, New List(Of String))
                ListaAbonosFolhas.AddRange(UtilVencimentosNew.GetValoresFolhaVencDescrRubrVencimentosExtra(Row_Folha.Try("PK_FolhasVencimentosDescricaoRubricas", 0), Ano, NIFEscola))
                TotalAbono_REFolhas += Row_Folha.Try("Activ190Valor", 0.0) + Row_Folha.Try("Activ191Valor", 0.0) + Row_Folha.Try("Activ192Valor", 0.0) + Row_Folha.Try("Activ197Valor", 0.0) + Row_Folha.Try("Activ198Valor", 0.0) + Row_Folha.Try("Activ199Valor", 0.0) + Row_Folha.Try("Activ957Valor", 0.0) + Row_Folha.Try("Activ519Valor", 0.0)
                TotalAbono_Funcionarios += ListaAbonosFolhas.Sum(Function(x) x.Valor_Abono)
            Next
            ' No folha line, or folha lines summing 0, leaves TotalAbono_REFolhas at 0 and adds
            ' the first message before moving on. Example: folha total 500.00 against employees
            ' 480.00 adds the difference message; 500.00 against 500.00 adds nothing.
            If TotalAbono_REFolhas = 0 Then ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(0, 0, 0, Row.Try("NumeroRequisicao", "0"), False, 0, 0, 0, "Verificar lista de pessoal associada ao abono (Folhas de Vencimentos)")) : Continue For
            If Arredonda(TotalAbono_REFolhas, 2) <> Arredonda(TotalAbono_Funcionarios, 2) Then
                ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(0, 0, 0, Row.Try("NumeroRequisicao", "0"), False, 0, 0, 0, "Verificar lista de pessoal associada ao abono (Folhas de Vencimentos), existe diferença no somatório dos valores"))
            End If
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists vencimentos of the month with a VencimentosDoenca row whose TosybeNiaativoCorrente is
    ''' negative and a CGA line with CodigoMovimento 7 and negative Remuneracao. There is no school
    ''' parameter, so the query covers every school with vencimentos in that year and month.
    ''' </summary>
    Public Function Check_DescontosCGAComRetroDoencaNegativos(Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE "
        Query &= "FROM VencimentosDoenca INNER JOIN "
        Query &= "Vencimentos ON VencimentosDoenca.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
        Query &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN "
        Query &= "VencimentosDescontosCGA ON Vencimentos.PK_Vencimento = VencimentosDescontosCGA.FK_Vencimento "
        ' The doença and CGA rows are each joined to the vencimento but not to each other, so any
        ' qualifying pair on the same vencimento is enough; DISTINCT keeps one row per vencimento.
        Query &= "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (VencimentosDoenca.TosybeNiaativoCorrente < 0) AND (VencimentosDescontosCGA.CodigoMovimento = 7) AND (VencimentosDescontosCGA.Remuneracao < 0) "
        Dim DT_Vencimentos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))
        If DT_Vencimentos.Rows.Count = 0 Then Return ListaFeedBackFinal

        For Each Row As DataRow In DT_Vencimentos.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, "Verificar retroativos de Doença"))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists vencimentos of the month whose CreatedBy starts with the fixed prefix and that carry
    ''' CGA lines with DataEfeito in months 1 to 8 of the hard-coded year, or social security lines
    ''' with one of the eight listed AnoMesReferencia values. No school filter is applied.
    ''' </summary>
    Public Function Check_Descontos_CGA_SS_AuxHorasExtrasJanAgo_2018(Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE "
        Query &= "FROM VencimentosDescontosCGA INNER JOIN "
        Query &= "Vencimentos ON VencimentosDescontosCGA.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
        Query &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        Query &= "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (Vencimentos.CreatedBy LIKE 'IGEFE-HE%') AND (YEAR(VencimentosDescontosCGA.DataEfeito) = 2018) AND (MONTH(VencimentosDescontosCGA.DataEfeito) < 9) "
        ' UNION, unlike UNION ALL, removes duplicates, so a vencimento matching both branches
        ' yields one entry.
        Query &= "UNION "
        Query &= "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE "
        Query &= "FROM Vencimentos INNER JOIN "
        Query &= "VencimentosDescontosSegSocial On Vencimentos.PK_Vencimento = VencimentosDescontosSegSocial.FK_Vencimento INNER JOIN "
        Query &= "Pessoal On Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        Query &= "WHERE (Vencimentos.Ano = @Ano) And (Vencimentos.Mes = @Mes) And (Vencimentos.CreatedBy Like 'IGEFE-HE%') AND (VencimentosDescontosSegSocial.AnoMesReferencia IN ('201801', '201802', '201803', '201804', '201805', '201806', '201807', '201808')) "
        Dim DT_Vencimentos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))
        If DT_Vencimentos.Rows.Count = 0 Then Return ListaFeedBackFinal

        For Each Row As DataRow In DT_Vencimentos.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, "Verificar descontos CGA/SS"))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists social security lines of the month, across all schools, whose ValorAbono or
    ''' ValorDesconto has more than two decimal places; the literal Valor column tells which of the
    ''' two amounts failed.
    ''' </summary>
    Public Function Check_Descontos_SS_CasasDecimais(Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, AnoMesReferencia, TipoRemuneracao, 'Tributável' AS Valor "
        Query &= "FROM Vencimentos INNER JOIN "
        Query &= "VencimentosDescontosSegSocial On Vencimentos.PK_Vencimento = VencimentosDescontosSegSocial.FK_Vencimento INNER JOIN "
        Query &= "Pessoal On Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        ' Each amount is cast to DECIMAL(38, 10) and compared with its two-decimal ROUND: 12.345
        ' differs from 12.35 and is listed, 12.30 equals its rounded value and is not. A line with
        ' both amounts off appears twice, once per literal.
        Query &= "WHERE (Vencimentos.Ano = @Ano) And (Vencimentos.Mes = @Mes) And (CAST(ValorAbono AS DECIMAL(38, 10)) <> ROUND(CAST(ValorAbono AS DECIMAL(38, 10)), 2)) "
        Query &= "UNION "
        Query &= "SELECT DISTINCT Vencimentos.PK_Vencimento, Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, AnoMesReferencia, TipoRemuneracao, 'Desconto' AS Valor "
        Query &= "FROM Vencimentos INNER JOIN "
        Query &= "VencimentosDescontosSegSocial On Vencimentos.PK_Vencimento = VencimentosDescontosSegSocial.FK_Vencimento INNER JOIN "
        Query &= "Pessoal On Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        Query &= "WHERE (Vencimentos.Ano = @Ano) And (Vencimentos.Mes = @Mes) And (CAST(ValorDesconto AS DECIMAL(38, 10)) <> ROUND(CAST(ValorDesconto AS DECIMAL(38, 10)), 2)) "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        For Each Row As DataRow In DT_Resultados.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ' Detail names the reference period, the TipoRemuneracao and which column failed.
            Dim AdicionaFeedBack As String = "Registo: " & Row.Try("AnoMesReferencia", "") & "; Tipo: " & Row.Try("TipoRemuneracao", "") & "; Coluna: " & Row.Try("Valor", "")

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, AdicionaFeedBack))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists each vencimento of the month and school whose person's cf has more than one vencimento
    ''' within a single FonteFinanciamento. Matching is by cf, so vencimentos of different Pessoal
    ''' records sharing a cf are counted and listed together.
    ''' </summary>
    Public Function Check_VencimentosDuplicados_MesmoNIF(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT DISTINCT V.PK_Vencimento, P.PK_Pessoal, P.NUMPROC, P.NOME, P.DOCENTE "
        Query &= "FROM Vencimentos V "
        Query &= "INNER JOIN Pessoal P ON V.FK_Pessoal = P.PK_Pessoal "
        Query &= "INNER JOIN ( "
        Query &= "SELECT P2.cf FROM Vencimentos V2 INNER JOIN Pessoal P2 ON V2.FK_Pessoal = P2.PK_Pessoal "
        Query &= "WHERE V2.Ano = @Ano AND V2.Mes = @Mes AND V2.FK_Escola = @IDEscola "
        ' The derived table groups by funding source and cf, so a cf duplicated in two sources
        ' appears twice and the outer DISTINCT collapses the repeated rows. Example: a cf with two
        ' vencimentos in source 1 and one in source 2 lists all three, including the one in source
        ' 2.
        Query &= "GROUP BY V2.FonteFinanciamento, P2.cf "
        Query &= "HAVING COUNT(*) > 1 "
        Query &= ") D ON D.cf = P.cf "
        Query &= "WHERE V.Ano = @Ano AND V.Mes = @Mes AND V.FK_Escola = @IDEscola "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        For Each Row As DataRow In DT_Resultados.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        Return ListaFeedBackFinal
    End Function

    ''' <summary>
    ''' Lists vencimentos of the month and school that have parentalidade absence rows whose absence
    ''' Letra is F140 or F141, with a fixed message pointing to a legal provision.
    ''' </summary>
    Public Function Check_VencimentosParentalidade_F140_141(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim ListaFeedBackFinal As New List(Of DTOValidadorDadosFunc)

        Dim Query As String = "SELECT DISTINCT PK_Vencimento, PK_Pessoal, NUMPROC, Vencimentos.Nome, DOCENTE "
        Query &= "FROM Vencimentos INNER JOIN "
        Query &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN "
        Query &= "VencimentosParentalidade On Vencimentos.PK_Vencimento = VencimentosParentalidade.FK_Vencimento INNER JOIN "
        ' VencimentosParentalidadeFaltas is joined on FK_Vencimento, the same key
        ' VencimentosParentalidade uses, and DISTINCT leaves one row per vencimento however many
        ' absences match.
        Query &= "VencimentosParentalidadeFaltas ON VencimentosParentalidade.FK_Vencimento = VencimentosParentalidadeFaltas.FK_Vencimento INNER JOIN "
        Query &= "FaltasFuncionarios On VencimentosParentalidadeFaltas.FK_FaltaFuncionario = FaltasFuncionarios.PK_FaltaFuncionario INNER JOIN "
        Query &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        Query &= "WHERE Ano = @Ano AND Mes = @Mes AND Vencimentos.FK_Escola = @IDEscola AND Faltas.Letra IN ('F140', 'F141') "
        Dim DT_Resultados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
        If DT_Resultados.Rows.Count = 0 Then Return ListaFeedBackFinal

        For Each Row As DataRow In DT_Resultados.Rows
            Dim Docente As Boolean = False
            Dim Numproc As Integer = Row.Try("Numproc", 0)
            Dim Nome As String = Row.Try("Nome", "")
            If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

            ListaFeedBackFinal.Add(New DTOValidadorDadosFunc(Row.Try("Pk_Vencimento", 0), Row.Try("Pk_Pessoal", 0), Numproc, Nome, Docente, 0, 0, 0, "Verifique OE2026 artigo 252 (Alteração ao Decreto-Lei n.º 89/2009, de 9 de abril) alínea e) e f) "))
        Next

        Return ListaFeedBackFinal
    End Function

End Class
End Namespace
