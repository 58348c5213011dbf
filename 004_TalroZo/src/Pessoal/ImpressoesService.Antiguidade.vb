' Builds the DataTables behind three printouts: a deduction map split by combined rate, and two
' variants of a service-time map. PrintMapa075 first loads the school's salary deduction rows for
' one month. It then walks the lines of the supplied file, grouped by total rate, and matches each
' line back to those rows to work out its discount. The two PrintMapa077 functions build a raw SQL
' aggregate over service-time records up to a cutoff date and copy each result row into a
' fixed-column table. Each call stands alone; no state is kept between calls.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Utilizadores
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports Telerik.Reporting.Processing
Imports TalroZo.DALDTOs

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports MilaLia.Reporting
Imports i9.relatorios.consulta
Imports System.Web
Imports System.ServiceModel
Imports ManuaisEscolares


Imports System.Text.RegularExpressions

Namespace Pessoal
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Obter dados Mapa 75
    ''' </summary>
    ''' <param name="IDEscola">Código da Escola</param>
    ''' <param name="AnoCivil">Ano Civil</param>
    ''' <param name="Mes">Mês</param>

    Function PrintMapa075(ByVal IDEscola As Integer, _
                          ByVal AnoCivil As Integer, _
                          ByVal Mes As Integer, _
                          ByVal FF As Integer, _
                          ByVal FichSS As DTOFicheiroSS) As List(Of DataTable)
        Dim svcSS As New SegurancaSocialService()
        Dim utl As New UtilService

        ' Loads every deduction line of the school's salaries for the given year and month. Each
        ' line is later matched to a file line by person, reference month, remuneration type and
        ' sign, so all four of those columns must stay in this select.
        Dim S As DataSet = DB.Select(Vencimento.Columns.Fk_Pessoal, VencimentosDescontosSegSocial.Columns.AnoMesReferencia, VencimentosDescontosSegSocial.Columns.TipoRemuneracao, VencimentosDescontosSegSocial.Columns.SinalDias, VencimentosDescontosSegSocial.Columns.NumeroDias, VencimentosDescontosSegSocial.Columns.ValorDesconto, VencimentosDescontosSegSocial.Columns.ValorAbono) _
                              .From(Vencimento.Schema) _
                              .InnerJoin(VencimentosDescontosSegSocial.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                              .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                              .And(Vencimento.Columns.Ano).IsEqualTo(AnoCivil) _
                              .And(Vencimento.Columns.Mes).IsEqualTo(Mes) _
                              .ExecuteDataSet



        Dim lt As New List(Of DataTable)

        ' Distinct staff keys from the deduction lines; when there are none, the beneficiary query
        ' is skipped and dt_PessoalDescontoBEN stays an empty table with no columns.
        Dim Distinct As List(Of Integer) = DataTables.Distinct(S.Tables(0), "Fk_Pessoal").ToList()
        Dim dt_PessoalDescontoBEN As DataTable = New DataTable()
        If Distinct.Count > 0 Then
            Dim sql_BEN As String
            sql_BEN = "SELECT " & PessoalDesconto.Fk_PessoalColumn.QualifiedName & ", " & PessoalDesconto.NumBeneficiarioColumn.QualifiedName & " "
            sql_BEN += "FROM " & Tables.PessoalDesconto & " INNER JOIN "
            sql_BEN += Tables.Desconto & " ON " & PessoalDesconto.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " "
            ' Keeps only staff who have a discount of type 12 with a non-blank beneficiary number,
            ' limited to the people found in this month's deductions.
            sql_BEN += "WHERE (" & Desconto.TipoDescontoColumn.QualifiedName & " = 12) AND (" & PessoalDesconto.NumBeneficiarioColumn.QualifiedName & " <> '') AND (" & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(Distinct, "") & ") "

            dt_PessoalDescontoBEN = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sql_BEN, SQL.EmptyParam)
        End If

        ' Groups the file lines by entity rate plus employee rate, so each distinct total rate
        ' gets its own output table. For example, 23.75 and 11 fall in the 34.75 group.
        Dim R As ILookup(Of Double, DTOLinhaFicheiroSS) = FichSS.FicheiroSS_Valores.ToLookup(Function(x) x.Taxa_Entidade + x.Taxa_Funcionario)
        For Each r_ In R
            Dim dt As New DataTable

            dt.Columns.Add("Taxa", GetType(String))
            dt.Columns.Add("TaxaNumero", GetType(Double))

            dt.Columns.Add("NISS", GetType(String))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("DataNascimento", GetType(String))
            dt.Columns.Add("MesReferencia", GetType(String))
            dt.Columns.Add("NumeroDias", GetType(Double))
            dt.Columns.Add("Codigo", GetType(String))
            dt.Columns.Add("Valor", GetType(Double))
            dt.Columns.Add("Desconto", GetType(Double))
            dt.AcceptChanges()

            ' R(r_.Key) returns the same lines as the group r_ itself: every file line whose
            ' combined rate equals this key.
            For Each f In R(r_.Key)
                Dim Valor As Double = f.Remuneracao_Final

                ' Valor defaults to the final remuneration. When FF equals one of the codes from
                ' FFService, the matching remuneration column is used instead. Cases are tested in
                ' order and the first match wins.
                Select Case FF
                    Case FFService.GetFF_111(AnoCivil, "")
                        Valor = f.Remuneracao_111
                    Case FFService.GetFF_123(AnoCivil, Mes, "")
                        Valor = f.Remuneracao_123
                    Case 242, FFService.GetFF_243(AnoCivil, "")
                        Valor = f.Remuneracao_242
                End Select

                ' Lines with nothing to report under the chosen column are dropped before any sign
                ' is applied, so they add no row.
                If Valor = 0 Then Continue For

                Dim Desconto As Double = 0

                Dim Abono As Boolean = False
                ' By default only the line's own staff key is searched for deduction rows.
                Dim LPKS As List(Of Integer) = New List(Of Integer)({f.FK_Pessoal})

                If dt_PessoalDescontoBEN.Rows.Count > 0 Then
                    Dim DR As DataRow() = dt_PessoalDescontoBEN.Select("NumBeneficiario = '" & f.Numero_SS & "'")
                    ' When several staff records share this line's number as beneficiary number,
                    ' the search list is replaced by all of their keys. Their deduction rows then
                    ' add up into one discount. With exactly one match, the line's own key is
                    ' kept.
                    If DR.Length > 1 Then
                        LPKS.Clear()

                        For Each drBen In dt_PessoalDescontoBEN.Select("NumBeneficiario = '" & f.Numero_SS & "'")
                            LPKS.Add(DataRows.Try(drBen, "FK_Pessoal", 0))
                        Next
                    End If
                End If

                ' Deduction rows for the searched staff with the same reference month,
                ' remuneration type and sign as the file line.
                Dim Linhas As DataRow() = S.Tables(0).Select("Fk_Pessoal IN " & UtilService.BuildIN(LPKS, "") _
                                                         & " AND AnoMesReferencia = '" & f.AnoMes_Referencia & "'" _
                                                         & " AND TipoRemuneracao = '" & f.Sigla_NaturezaRemun & "'" _
                                                         & " AND SinalDias = '" & f.Sinal_Remuneracao & "'")

                For Each drVenc In Linhas
                    Dim SinalDias As String = utl.TryGetValue(drVenc("SinalDias"), "")

                    ' From civil year 2021 on, a deduction row only counts if its ValorAbono
                    ' equals the line's final remuneration. This holds even when Valor was taken
                    ' from another remuneration column.
                    If AnoCivil >= 2021 Then
                        If Not DataRows.Try(Of Double)(drVenc, "ValorAbono", 0) = f.Remuneracao_Final Then
                            Continue For
                        End If
                    End If

                    ' Rows whose SinalDias is "-" subtract their deduction. For example, rows of
                    ' 50 (+) and 20 (-) give a discount of 30.
                    If SinalDias = "-" Then
                        Desconto += (-1 * DataRows.Try(Of Double)(drVenc, "ValorDesconto", 0))
                    Else
                        Desconto += DataRows.Try(Of Double)(drVenc, "ValorDesconto", 0)
                    End If

                    ' Marks that at least one deduction row was counted, so the discount is not
                    ' worked out from the rate below.
                    Abono = True
                Next

                ' Negative lines are reported with a negative value. This happens after the zero
                ' check and before the fallback discount, so that discount takes the same sign.
                If f.Sinal_Remuneracao = "-" Then Valor = (-1 * Valor)

                ' With no matching deduction rows, the discount is the employee share of the
                ' value. For example, 1000 at 11% gives 110, or -110 on a "-" line.
                If Not Abono Then
                    Desconto = Valor * (f.Taxa_Funcionario / 100)
                End If

                ' Text label for the group, such as "34.75%"; the same combined rate also goes
                ' into TaxaNumero as a number.
                Dim taxa As String = UtilService.Arredonda(f.Taxa_Entidade + f.Taxa_Funcionario, 2) & "%"

                ' Values are placed by position, so their order must match the column order added
                ' above.
                dt.Rows.Add(New Object() {taxa,
                                          UtilService.Arredonda(f.Taxa_Entidade + f.Taxa_Funcionario, 2),
                                          f.Numero_SS,
                                          f.Nome_Beneficiario,
                                          f.Data_Nascimento,
                                          f.AnoMes_Referencia,
                                          f.Numero_Dias,
                                          f.Sigla_NaturezaRemun,
                                          Valor,
                                          UtilService.Arredonda(Desconto, 2)})
            Next

            ' A rate group whose lines were all skipped produces no table at all.
            If Not dt.Rows.Count = 0 Then lt.Add(dt)
        Next

        Return lt
    End Function

    ''' <summary>
    ''' Returns one row per person with summed service-time counters for periods ending on or before
    ''' Data.
    ''' </summary>
    Public Function PrintMapa077_Docente(ByVal Data As Date, ByVal LPKS As List(Of Integer), ByVal AnoRegistoBiografico As String, ByVal ValidarDataEntradaEscola As Boolean) As DataTable
        Dim strSQL As String = ""
        Dim LProh As New List(Of Integer)
        Dim utl As New UtilService

        ' The IN list starts with -1, so it stays valid SQL when LPKS is empty. An empty list
        ' gives (-1), and keys 4 and 9 give (-1, 4, 9).
        Dim P As String = "(-1"

        Dim dtResultado As New DataTable
        Dim S As New DataSet

        ' When a biographical year is given, staff who already have service-time records described
        ' with that year are left out.
        If Trim(AnoRegistoBiografico) <> "" Then
            S = DB.Select("DISTINCT " & PessoalTempoServico.Columns.Fk_Pessoal) _
                                  .From(PessoalTempoServico.Schema) _
                                  .Where(PessoalTempoServico.Columns.Fk_Pessoal).In(LPKS) _
                                  .And(PessoalTempoServico.Columns.AnoDescricao).IsEqualTo(AnoRegistoBiografico) _
                                  .ExecuteDataSet

            LProh = DataTables.Distinct(S.Tables(0), "FK_Pessoal").ToList()

            ' RemoveAll changes the list object the caller passed in, so the caller sees it
            ' without the excluded keys.
            LPKS.RemoveAll(Function(x) LProh.Contains(x))

        End If


        For x As Integer = 0 To LPKS.Count - 1
            P += ", " & LPKS(x)
        Next

        P += ")"

        dtResultado.Columns.Add("Processo", GetType(Integer))
        dtResultado.Columns.Add("Nome", GetType(String))
        dtResultado.Columns.Add("AntesProf", GetType(Integer))
        dtResultado.Columns.Add("DespoisProf", GetType(Integer))
        dtResultado.Columns.Add("Antiguidade", GetType(Integer))
        dtResultado.Columns.Add("Progressao", GetType(Integer))
        dtResultado.Columns.Add("Aposentacao", GetType(Integer))
        dtResultado.Columns.Add("Vinculo", GetType(String))
        dtResultado.Columns.Add("InicioFuncoes", GetType(String))
        dtResultado.AcceptChanges()

        strSQL = "SELECT " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", "
        strSQL += Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.ConcursoAntes & ") AS AntesProf, "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.ConcursoDepois & ") AS DepoisProf, "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Antiguidade & ") AS Antiguidade, "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Progressao & ") AS Progressao, "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Aposentacao & ") "
        strSQL += "AS Aposentacao, " & Tables.Me_Acesso & "." & Me_Acesso.Columns.Abreviatura & ", "
        strSQL += Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Datainic & " "

        strSQL += "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
        strSQL += Tables.Pessoal & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        strSQL += Tables.Me_Acesso & " ON " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Vinculo & " = " & Tables.Me_Acesso & "." & Me_Acesso.Columns.Pk_MEAcessos & " "

        ' Only service periods whose end date is on or before the @Data parameter are summed.
        ' Data.Date is passed, so any time of day is dropped.
        strSQL += "WHERE (" & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " IN " & P & ") AND (" & utl.SQLDateLessOrEqual(PessoalTempoServico.DataFimColumn.QualifiedName, "@Data") & ") "

        ' Optionally also requires the person's school entry date to be on or before the same
        ' cutoff.
        If ValidarDataEntradaEscola Then
            strSQL += "AND (" & utl.SQLDateLessOrEqual(DALPESSOAL.Pessoal.DataEntradaEscolaColumn.QualifiedName, "@Data") & ") "
        End If

        ' Every non-summed column in the select must appear here. The link abbreviation comes from
        ' the person's own Vinculo, so each person yields a single row.
        strSQL += "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Me_Acesso & "." & Me_Acesso.Columns.Abreviatura & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Datainic & " "
        strSQL += "ORDER BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome

        Dim F As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("Data", Data.Date))

        For Each r As DataRow In F.Rows
            ' A blank start date stays blank; otherwise it is reparsed and rewritten as
            ' zero-padded day, month and year.
            Dim DInicio As String = utl.TryGetValue(r("DataInic"), "")

            If Trim(DInicio) <> "" Then
                DInicio = UtilService.CDateMinha(DInicio).To_ddmmyyyy_ZeroPadded
            End If

            ' Null counters become 0 and a null name becomes empty before the name is converted to
            ' proper case. Values go in by position, matching the column order above.
            dtResultado.Rows.Add(New Object() {utl.TryGetValue(r("NumProc"), 0),
                                               UtilService.ToProperCase(utl.TryGetValue(r("Nome"), "")),
                                               utl.TryGetValue(r("AntesProf"), 0),
                                               utl.TryGetValue(r("DepoisProf"), 0),
                                               utl.TryGetValue(r("Antiguidade"), 0),
                                               utl.TryGetValue(r("Progressao"), 0),
                                               utl.TryGetValue(r("Aposentacao"), 0),
                                               utl.TryGetValue(r("Abreviatura"), ""),
                                               DInicio})
        Next

        dtResultado.AcceptChanges()

        Return dtResultado
    End Function

    ''' <summary>
    ''' Like the other service-time map, but it takes no biographical-year filter and reports name,
    ''' category, link and summed Antiguidade only.
    ''' </summary>
    Public Function PrintMapa077_NaoDocente(ByVal Data As Date, ByVal LPKS As List(Of Integer), ByVal ValidarDataEntradaEscola As Boolean) As DataTable
        Dim strSQL As String = ""
        Dim utl As New UtilService

        ' Same -1 prefix as above, so an empty LPKS still gives a valid IN clause.
        Dim P As String = "(-1"
        Dim dtResultado As New DataTable
        Dim S As DataSet
        For x As Integer = 0 To LPKS.Count - 1
            P += ", " & LPKS(x)
        Next

        P += ")"

        dtResultado.Columns.Add("Nome", GetType(String))
        dtResultado.Columns.Add("Cargo", GetType(String))
        dtResultado.Columns.Add("Tipo1", GetType(String))
        dtResultado.Columns.Add("Tipo2", GetType(String))
        dtResultado.Columns.Add("NumeroDias", GetType(Integer))
        dtResultado.AcceptChanges()

        strSQL = "SELECT " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", "
        strSQL += Tables.CategoriaProfissional & "." & CategoriaProfissional.Columns.Categoria & ", "
        strSQL += "SUM(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Antiguidade & ") AS Antiguidade, "
        strSQL += "" & Tables.Me_Acesso & "." & Me_Acesso.Columns.VinculoContinente & " "
        strSQL += "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
        strSQL += Tables.Pessoal & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        ' The link is joined through each service period's Fk_Vinculo, not the person's current
        ' link. A person with periods under different links therefore gets one row per
        ' VinculoContinente, each with its own Antiguidade sum.
        strSQL += Tables.Me_Acesso & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Vinculo & " = " & Tables.Me_Acesso & "." & Me_Acesso.Columns.Pk_MEAcessos & " INNER JOIN "
        strSQL += Tables.CategoriaProfissional & " ON " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Id_Categoria & " = " & Tables.CategoriaProfissional & "." & CategoriaProfissional.Columns.Pk_CategoriaProfissional & " "

        strSQL += "WHERE (" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Pessoal & " IN " & P & ") AND (" & utl.SQLDateLessOrEqual(PessoalTempoServico.DataFimColumn.QualifiedName, "@Data") & ") "
        If ValidarDataEntradaEscola Then
            strSQL += "AND (" & utl.SQLDateLessOrEqual(DALPESSOAL.Pessoal.DataEntradaEscolaColumn.QualifiedName, "@Data") & ") "
        End If
        strSQL += "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Me_Acesso & "." & Me_Acesso.Columns.VinculoContinente & ", " & Tables.CategoriaProfissional & "." & CategoriaProfissional.Columns.Categoria & " "
        strSQL += "ORDER BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome

        S = New DataSet
        S.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("Data", Data.Date)))

        Dim R As DataRow
        For Each R In S.Tables(0).Rows
            ' Tipo2 is always written as an empty string. NumeroDias receives the summed
            ' Antiguidade, or 0 when it is null.
            dtResultado.Rows.Add(New Object() {UtilService.ToProperCase(utl.TryGetValue(R.Item("Nome"), "")),
                                               utl.TryGetValue(R.Item("Categoria"), ""),
                                               utl.TryGetValue(R.Item("VinculoContinente"), ""),
                                               "",
                                               utl.TryGetValue(R.Item("Antiguidade"), 0)})
        Next

        dtResultado.AcceptChanges()
        Return dtResultado
    End Function
End Class
End Namespace
