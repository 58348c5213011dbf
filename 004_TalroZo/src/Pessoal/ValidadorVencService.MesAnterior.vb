' Compares a school's payroll entries for a given month with those of the month before and returns
' the differences as DTOValidadorDadosFunc entries. Both functions work the same way. They derive
' the previous period, with January rolling back to December of the year before. They run one
' grouped SQL query with the previous period's parameters and the same query with the given
' period's parameters. They then match the two resulting DataTables in memory with
' DataTable.Select. The supplements check compares per-employee totals of supplements ('S') and
' gratifications ('G') and reports types whose totals differ or exist in only one month. The
' discounts check reports, per employee, the names of discounts present last month but missing
' from the given month.
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports MilaLia.Core
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports System.Data.SqlClient
Imports TalroZo.MUDIFS
Imports MilaLia.Core.Extensions.Data
Imports System.Data

Namespace Pessoal

    Partial Public Class ValidadorVencService

        ''' <summary>
        ''' Builds a list of supplement and gratification differences between the previous month and
        ''' Mes/Ano for the school IDEscola, with at most one entry per employee and type. An empty
        ''' list means both months have the same rounded non-zero totals for every employee and
        ''' type.
        ''' </summary>
        Private Function Check_DiferencasSuplementosMesAnteriorEsteMes(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)

            Dim listaTotal As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim AnoAnterior As Integer = 0
            Dim MesAnterior As Integer = 0

            ' Mes = 1 gives MesAnterior 12 and AnoAnterior Ano - 1, and Mes = 7 gives MesAnterior
            ' 6 in the same year. Mes is not range-checked, so Mes = 0 would give MesAnterior -1.
            Select Case Mes
                Case 1
                    MesAnterior = 12
                    AnoAnterior = Ano - 1
                Case Else
                    MesAnterior = Mes - 1
                    AnoAnterior = Ano
            End Select

            'agora buscar as diferenças
            'vamos obter os dados do mes anterior
            Dim strSql As String = ""
            ' The first half sums supplement values per employee and tags the rows 'S', while the
            ' second half does the same for gratifications with 'G'. MIN picks the lowest salary
            ' record id when an employee has several in the month. Lines with value 0 are filtered
            ' out before summing, so a type whose lines are all zero produces no row at all.
            strSql = "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", SUM(" & VencimentosSuplemento.ValorColumn.QualifiedName & ") AS Valor, 'S' AS Tipo  "
            strSql &= "FROM " & Tables.VencimentosSuplemento & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & VencimentosSuplemento.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            strSql &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @AnoAnterior) AND (" & Vencimento.MesColumn.QualifiedName & " = @MesAnterior) AND (" & VencimentosSuplemento.ValorColumn.QualifiedName & " <> 0)  "
            strSql &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            ' The two halves differ in the literal Tipo column, so UNION can never merge an 'S'
            ' row with a 'G' row. It only drops rows that are identical in every column.
            strSql &= "UNION "
            strSql &= "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", SUM(" & VencimentosGratificaco.ValorColumn.QualifiedName & ") AS Valor, 'G' AS Tipo  "
            strSql &= "FROM " & Tables.VencimentosGratificaco & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & VencimentosGratificaco.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            strSql &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @AnoAnterior) AND (" & Vencimento.MesColumn.QualifiedName & " = @MesAnterior) AND (" & VencimentosGratificaco.ValorColumn.QualifiedName & " <> 0)  "
            strSql &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

            ' Runs against the previous period. Values go in as named parameters, and only column
            ' and table names are concatenated into the text.
            Dim DTAnoAnterior As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql,
                                                   SQL.Parameter("IDEscola", IDEscola),
                                                   SQL.Parameter("AnoAnterior", AnoAnterior),
                                                   SQL.Parameter("MesAnterior", MesAnterior))

            'e os dados que aparecem no mes/ano actual
            strSql = "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", SUM(" & VencimentosSuplemento.ValorColumn.QualifiedName & ") AS Valor, 'S' AS Tipo  "
            strSql &= "FROM " & Tables.VencimentosSuplemento & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & VencimentosSuplemento.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            ' This query is the same as the previous-period one except for the @Ano/@Mes
            ' parameters. Both tables therefore have identical columns, which the Select filters
            ' below rely on.
            strSql &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & VencimentosSuplemento.ValorColumn.QualifiedName & " <> 0)  "
            strSql &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            strSql &= "UNION "
            strSql &= "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", SUM(" & VencimentosGratificaco.ValorColumn.QualifiedName & ") AS Valor, 'G' AS Tipo  "
            strSql &= "FROM " & Tables.VencimentosGratificaco & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & VencimentosGratificaco.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            strSql &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & VencimentosGratificaco.ValorColumn.QualifiedName & " <> 0)  "
            strSql &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "

            Dim DTAnoActual As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql,
                                   SQL.Parameter("IDEscola", IDEscola),
                                   SQL.Parameter("Ano", Ano),
                                   SQL.Parameter("Mes", Mes))

            'Agora fazer merge dos valores dos dois datatables
            Dim ListaIDsFunc As List(Of Integer) = DTAnoAnterior.ColumnAsList(Of Integer)("PK_Pessoal").Distinct.ToList

            ' Produces every employee id found in either month, with previous-month ids first and
            ' then ids that appear only in the selected month. This way each employee is processed
            ' exactly once in the loop below.
            For Each dr As DataRow In DTAnoActual.Rows
                If Not ListaIDsFunc.Contains(dr("PK_Pessoal")) Then
                    ListaIDsFunc.Add(dr("PK_Pessoal"))
                End If
            Next

            'Agara vamos tratar dos resultados e ver as diferenças
            Dim LstIgnoreThisDre As New List(Of String)

            For i As Integer = 0 To ListaIDsFunc.Count - 1
                Dim PkFunc As Integer = ListaIDsFunc(i)
                Dim DtDesctsActuais As DataRow()
                ' DtDesctsActuais holds this employee's previous-month rows here. The grouping
                ' gives one row per type, so the array has at most two entries.
                DtDesctsActuais = DTAnoAnterior.Select("PK_Pessoal = " & PkFunc & "")

                'No DT cabem tanto suplementos como gratificações

                For x As Integer = 0 To DtDesctsActuais.Length - 1
                    Dim dr As DataRow = DtDesctsActuais(x)

                    Dim PkVenc As Integer = dr.Try("PK_Vencimento", 0)
                    Dim Numproc As Integer = dr.Try("Numproc", 0)
                    Dim NomeFunc As String = dr.Try("Nome", "")
                    Dim TipoIn As String = dr.Try("Tipo", "")

                    'Verificar se o vencimento do ano anterior também existe para este funcionario
                    Dim EDocente As Boolean = If(Trim(dr.Try("Docente", "")) = "S", True, False)
                    ' ValorMesActual holds the previous-month total at this point. Both totals
                    ' pass through the same Arredonda(..., 2) call before they are compared, so
                    ' the comparison is made on equally rounded values.
                    Dim ValorMesActual As Double = UtilService.Arredonda(dr.Try("Valor", 0.0), 2)

                    Dim SelectDrsAnoAnterior As DataRow()
                    ' SelectDrsAnoAnterior holds the selected-month row for the same employee and
                    ' type. Tipo comes from the query literal, so it is 'S' or 'G'.
                    SelectDrsAnoAnterior = DTAnoActual.Select("PK_Pessoal = " & PkFunc & " AND Tipo = '" & TipoIn & "'")

                    ' No selected-month row means the type existed only last month. The entry
                    ' carries the previous total in the sixth argument, 0 in the seventh, and the
                    ' label "Suplementos" or "Gratificações" as the last argument.
                    If SelectDrsAnoAnterior Is Nothing OrElse SelectDrsAnoAnterior.Count = 0 Then
                        listaTotal.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, NomeFunc, EDocente, ValorMesActual, 0, 0, If(TipoIn = "S", "Suplementos", "Gratificações")))
                    Else
                        'Perfeito

                        'validar o valor dos dados do mes anterior
                        Dim ValorMesAnterior As Double = UtilService.Arredonda(SelectDrsAnoAnterior(0).Try("Valor", 0.0), 2)
                        ' For example, a previous total of 150.00 and a selected-month total of
                        ' 175.50 add an entry with both values. If the totals are equal after
                        ' rounding, nothing is added.
                        If ValorMesActual <> ValorMesAnterior Then
                            listaTotal.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, NomeFunc, EDocente, ValorMesActual, ValorMesAnterior, 0, If(TipoIn = "S", "Suplementos", "Gratificações")))
                        End If

                    End If
                    ' Marks the employee/type pair as handled with a key such as "42##S", so the
                    ' second pass does not report it again.
                    LstIgnoreThisDre.Add(PkFunc & "##" & TipoIn)

                Next

                'verificar as diferenças que existem agora na BD e que não foram tratadas acima
                DtDesctsActuais = DTAnoActual.Select("PK_Pessoal = " & PkFunc & "")

                'No DT cabem tanto suplementos como gratificações

                For x As Integer = 0 To DtDesctsActuais.Length - 1
                    ' The second pass walks this employee's selected-month rows to find types that
                    ' the first pass never saw.
                    Dim dr As DataRow = DtDesctsActuais(x)

                    ' Every previous-month row was keyed in the first pass. Any row that gets past
                    ' this check is therefore a type present only in the selected month.
                    Dim TipoIn As String = dr.Try("Tipo", "")
                    'ignorar o tipo de dados que já tratamos acima
                    If LstIgnoreThisDre.Contains(PkFunc & "##" & TipoIn) Then
                        Continue For
                    End If

                    Dim PkVenc As Integer = dr.Try("PK_Vencimento", 0)
                    Dim Numproc As Integer = dr.Try("Numproc", 0)
                    Dim NomeFunc As String = dr.Try("Nome", "")

                    'Verificar se o vencimento do ano anterior também existe para este funcionario
                    Dim EDocente As Boolean = If(Trim(dr.Try("Docente", "")) = "S", True, False)
                    ' ValorMesAnterior holds the selected-month total at this point, rounded the
                    ' same way as in the first pass.
                    Dim ValorMesAnterior As Double = UtilService.Arredonda(dr.Try("Valor", 0.0), 2)

                    Dim SelectDrsAnoAnterior As DataRow()
                    SelectDrsAnoAnterior = DTAnoAnterior.Select("PK_Pessoal = " & PkFunc & " AND Tipo = '" & TipoIn & "'")

                    If SelectDrsAnoAnterior Is Nothing OrElse SelectDrsAnoAnterior.Count = 0 Then
                        ' This mirrors the first pass: 0 goes in the sixth argument and the
                        ' selected-month total in the seventh. That marks a type that appeared
                        ' this month without existing the month before.
                        listaTotal.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, NomeFunc, EDocente, 0, ValorMesAnterior, 0, If(TipoIn = "S", "Suplementos", "Gratificações")))
                    Else
                        'Perfeito

                        'validar o valor dos dados do mes anterior
                        Dim ValorMesActual As Double = UtilService.Arredonda(SelectDrsAnoAnterior(0).Try("Valor", 0.0), 2)
                        If ValorMesActual <> ValorMesAnterior Then
                            listaTotal.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, NomeFunc, EDocente, ValorMesActual, ValorMesAnterior, 0, If(TipoIn = "S", "Suplementos", "Gratificações")))
                        End If
                    End If
                    ' Keeps the key list complete for any later row of this employee with the same
                    ' type.
                    LstIgnoreThisDre.Add(PkFunc & "##" & TipoIn)

                Next

            Next


            ' An employee can contribute up to two entries, one for supplements and one for
            ' gratifications.
            Return listaTotal
        End Function



        ''' <summary>
        ''' Returns one entry per employee whose previous month had non-zero discounts that are
        ''' absent from Mes/Ano. Instead of amounts, the entry carries the missing discount names
        ''' joined into one text.
        ''' </summary>
        Private Function Check_DiferencasDescontosMesAnteriorNaoTemEsteMes(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim listaTotal As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim UtilService As New UtilService
            Dim AnoAnterior As Integer = 0
            Dim MesAnterior As Integer = 0

            ' Uses the same month rollover as the supplements check: January maps to December of
            ' Ano - 1.
            Select Case Mes
                Case 1
                    MesAnterior = 12
                    AnoAnterior = Ano - 1
                Case Else
                    MesAnterior = Mes - 1
                    AnoAnterior = Ano
            End Select

            Dim strSql As String = ""
            ' Returns one row per employee and discount, with the discount id and its name aliased
            ' as Desconto. Discount lines with value 0 are excluded, so a discount kept at zero
            ' this month counts as missing.
            strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & " AS Desconto  "
            strSql &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            strSql &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            strSql &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @AnoAnterior) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @MesAnterior) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0)  "
            strSql &= "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX

            ' Runs against the previous period.
            Dim dtMesAnterior As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql,
                                                   SQL.Parameter("IDEscola", IDEscola),
                                                   SQL.Parameter("AnoAnterior", AnoAnterior),
                                                   SQL.Parameter("MesAnterior", MesAnterior))

            strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & " AS Desconto  "
            strSql &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            strSql &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            strSql &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            ' Same query as above, restricted to the selected Ano/Mes. Discounts are later matched
            ' between the two tables by PK_Desconto.
            strSql &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0)  "
            strSql &= "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX


            ' Runs against the selected period.
            Dim dtMesActual As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql,
                                   SQL.Parameter("IDEscola", IDEscola),
                                   SQL.Parameter("Ano", Ano),
                                   SQL.Parameter("Mes", Mes))

            'Agora fazer merge dos valores dos dois datatables
            Dim ListaIDsFunc As New List(Of Integer)

            ' Ids come only from the previous month. An employee whose discounts all appear only
            ' this month is never examined, because only disappearances are reported.
            For Each dr As DataRow In dtMesAnterior.Rows
                If Not ListaIDsFunc.Contains(dr("PK_Pessoal")) Then
                    ListaIDsFunc.Add(dr("PK_Pessoal"))
                End If
            Next
            ' Collects the names of this employee's missing discounts. It is reset at the start of
            ' each employee's iteration.
            Dim strExtra As String = ""

            'Agara vamos tratar dos resultados e ver as diferenças
            For i As Integer = 0 To ListaIDsFunc.Count - 1
                strExtra = ""
                Dim DtDesctsActuais As DataRow()
                ' DtDesctsActuais holds this employee's previous-month discount rows here, one per
                ' discount.
                DtDesctsActuais = dtMesAnterior.Select("PK_Pessoal = " & ListaIDsFunc(i) & "")

                'No DT cabem os descontos de vencimentos
                'Verificar quais os descontos que são os descontos que tinha no mes anterior e que deixaram de existir
                For x As Integer = 0 To DtDesctsActuais.Length - 1
                    Dim dr As DataRow = DtDesctsActuais(x)

                    Dim PkDesct As Integer = dr.Try("PK_Desconto", 0)
                    Dim _Desconto As String = dr.Try("Desconto", "")


                    'Verificar se o vencimento do ano anterior também existe para este funcionario
                    Dim DeltaDesct As DataRow()
                    ' Matching is done by discount id, not by name, so a renamed discount with the
                    ' same id still counts as present.
                    DeltaDesct = dtMesActual.Select("PK_Pessoal = " & ListaIDsFunc(i) & " AND PK_Desconto = " & PkDesct & "")

                    ' For example, if last month had discounts A, B and C and this month has only
                    ' A, then B and C are missing and strExtra becomes "B; C".
                    If DeltaDesct.Length = 0 Then

                        'este desconto existiu no mes anterior mas não existe este mes, tem que ser acrescentado aos descontos que não retornaram
                        If Trim(strExtra) = "" Then
                            ' The first name starts the list without a separator. If that name is
                            ' blank, strExtra stays empty and the next name also starts without a
                            ' separator.
                            strExtra = _Desconto
                        Else
                            strExtra &= "; " & _Desconto
                        End If


                    End If

                Next

                'temos de ver que rubricas é que não aparecem este mês

                'Aqui so ficam as rubricas que não resultaram
                If Trim(strExtra) <> "" Then
                    ' These defaults remain when the chosen row has DBNull in a column.
                    Dim PkVenc As Integer = 0
                    Dim PkFunc As Integer = 0
                    Dim Numproc As Integer = 0
                    Dim NomeFunc As String = ""
                    Dim EDocente As Boolean = False

                    Dim DrAnoAnterior As DataRow()
                    ' Employee details are taken from this employee's rows in the selected month,
                    ' or from the previous month's rows when the selected month has none.
                    DrAnoAnterior = dtMesActual.Select("PK_Pessoal = " & ListaIDsFunc(i) & "")
                    ' An employee whose discounts have all disappeared has no selected-month rows,
                    ' so the previous-month rows supply the details instead.
                    If DrAnoAnterior.Length = 0 Then
                        DrAnoAnterior = DtDesctsActuais
                    End If

                    ' Only the first row is read because of the Exit For below. The employee
                    ' columns come from the GROUP BY, so every row of the employee carries the
                    ' same values.
                    For x As Integer = 0 To DrAnoAnterior.Length - 1
                        Dim dr As DataRow = DrAnoAnterior(x)

                        ' DataRow lookup by name ignores case when there is no exact match, so
                        ' "Pk_Vencimento" finds the PK_Vencimento alias.
                        If dr("Pk_Vencimento") IsNot DBNull.Value Then
                            PkVenc = dr("Pk_Vencimento")
                        End If

                        If dr("Pk_Pessoal") IsNot DBNull.Value Then
                            PkFunc = dr("Pk_Pessoal")
                        End If

                        If dr("Numproc") IsNot DBNull.Value Then
                            Numproc = dr("Numproc")
                        End If

                        If dr("Nome") IsNot DBNull.Value Then
                            NomeFunc = dr("Nome")
                        End If

                        If dr("Docente") IsNot DBNull.Value Then
                            ' Docente is trimmed before the comparison, so padded values such as
                            ' "S " also count as docente.
                            If Trim(dr("Docente")) = "S" Then
                                EDocente = True
                            End If
                        End If
                        Exit For
                    Next

                    ' PkFunc stays 0 only when no row with an employee id was found, and then no
                    ' entry is added.
                    If PkFunc <> 0 Then
                        ' The three numeric value arguments are 0 because this check reports
                        ' names, not amounts. strExtra goes in the label position.
                        listaTotal.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, NomeFunc, EDocente, 0, 0, 0, strExtra))
                    End If

                End If

            Next

            ' The list holds at most one entry per employee from the previous month, and it is
            ' empty when every previous discount still exists this month.
            Return listaTotal
        End Function


    End Class
End Namespace
