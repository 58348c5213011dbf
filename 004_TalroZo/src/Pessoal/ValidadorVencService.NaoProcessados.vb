' Runs three payroll checks for one school, year and month, and each returns its own list of
' DTOValidadorDadosFunc alerts: discounts new since the previous month, active staff without a
' processed salary for a funding source they work under, and processed salaries stored without a
' pay reduction rate that recalculation says should apply. Each check loads its data into
' DataTables through SQL.Q on the Pessoal connection, then filters those tables in memory with
' DataTable.Select. DBNull columns fall back to 0, an empty string or False. The Docente flag is
' true only when the trimmed value is "S". The checks share no state and can run in any order.
Imports TalroZo.DALDTOsPESSOAL.DTOConsultaAbonosFunc
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports PessoalDal = InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.DTOPessoal
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOsPESSOAL.DTOConsultaDescontosFunc
Imports TalroZo.DALDTOsPESSOAL.DTOConsultaFaltasFunc
Imports TalroZo.DALDTOsPESSOAL.DTOConsultaHorasDadasFunc
Imports TalroZo.DALDTOsPESSOAL.DTOConsultaMediaBase
Imports TalroZo.DALDTOsPESSOAL.DTOPessoal
Imports TalroZo.DALDTOsPESSOAL.DTOVencimentoAbonos
Imports TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc
Imports TalroZo.DALDTOs.DTOVencimento
Imports TalroZo.GLOBAL_

Namespace Pessoal
    Partial Public Class ValidadorVencService

#Region "DESCONTOS"

        ''' <summary>
        ''' Builds one alert per employee whose salary this month has nonzero discounts that
        ''' employee did not have last month. The alert text lists the new discount names separated
        ''' by "; ".
        ''' </summary>
        Private Function Check_DiferencasDescontosMesAtualNaoTemMesAnterior(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim ListaAlertas As New List(Of DTOValidadorDadosFunc)
            Dim Util As New UtilService()

            Dim StrSql As String
            Dim MesAnterior As Integer = 0
            Dim AnoAnterior As Integer = 0


            ' Works out the previous period, rolling January back to December of the prior year.
            ' For example, Mes 1 with Ano 2021 gives 12 and 2020, and Mes 5 gives 4 in the same
            ' year.
            Select Case Mes
                Case 1
                    MesAnterior = 12
                    AnoAnterior = Ano - 1
                Case Else
                    MesAnterior = Mes - 1
                    AnoAnterior = Ano

            End Select


            ' Groups by employee and discount so each discount appears once per person, even if
            ' several salary rows exist in the month. MIN picks the lowest salary key in each
            ' group. Discount lines with a value of zero are excluded, so they are never treated
            ' as present.
            StrSql = "SELECT " _
                  & "MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & " AS Desconto  " _
                  & "FROM " & Tables.VencimentosDesconto & " INNER JOIN " _
                  & Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN " _
                  & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & " INNER JOIN " _
                  & Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " " _
                  & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @AnoAnterior) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @MesAnterior) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0)  " _
                  & "GROUP BY " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX
            ' The previous-month table is used only as a lookup for the per-employee comparison
            ' below.
            Dim dtDescontosMesAnterior As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("AnoAnterior", AnoAnterior), SQL.Parameter("MesAnterior", MesAnterior))
            ' Same query as above, but for the month being validated.
            StrSql = "SELECT " _
                  & "MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & " AS Desconto  " _
                  & "FROM " & Tables.VencimentosDesconto & " INNER JOIN " _
                  & Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN " _
                  & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & " INNER JOIN " _
                  & Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " " _
                  & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0)  " _
                  & "GROUP BY " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX
            ' Its rows drive the comparison, so only employees with at least one nonzero discount
            ' this month can be flagged. Discounts that disappeared since last month are never
            ' reported.
            Dim dtDescontosMesAtual As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            'CONSTRUIMOS A LISTA COM OS PK_PESSOAL DOS VENCIMENTOS DO MÊS ATUAL
            Dim ListaPKPessoal As New List(Of Integer)
            ' Collects each employee key once, in the order it first appears in the current-month
            ' rows.
            For Each DataRow As DataRow In dtDescontosMesAtual.Rows
                If Not (ListaPKPessoal.Contains(DataRow!PK_Pessoal)) Then
                    ListaPKPessoal.Add(DataRow!PK_Pessoal)
                End If
            Next

            ' Identity fields and the alert text are reset for each employee, so nothing carries
            ' over between people.
            For AuxCount As Integer = 0 To ListaPKPessoal.Count - 1
                Dim StrDespProcessar As String = ""
                Dim PK_Vencimento As Integer = 0
                Dim Pk_Pessoal As Integer = 0
                Dim NumProc As Integer = 0
                Dim LNome As String = ""
                Dim LDocente As Boolean = False


                'PARA CADA FUNCIONÁRIO... VERIFICAR SE TEM OS MESMOS DESCONTOS DO MÊS ANTERIOR... SE NÃO TIVER ADICIONAR AO RESULTADO DESCONTO DIFERENTE
                For Each DataRow As DataRow In dtDescontosMesAtual.Select("PK_Pessoal = " & ListaPKPessoal(AuxCount) & "")
                    ' A null discount key stays 0, and the lookup below then searches the previous
                    ' month for discount 0.
                    Dim IDDesconto As Integer = 0
                    Dim f_Desconto As String = ""
                    If Not DataRow!PK_Desconto Is DBNull.Value Then
                        IDDesconto = DataRow!PK_Desconto
                    End If
                    If Not DataRow!Desconto Is DBNull.Value Then
                        f_Desconto = DataRow!Desconto
                    End If

                    If Not DataRow!Pk_Vencimento Is DBNull.Value Then
                        PK_Vencimento = DataRow!Pk_Vencimento
                    End If

                    If Not DataRow!Pk_Pessoal Is DBNull.Value Then
                        Pk_Pessoal = DataRow!Pk_Pessoal
                    End If
                    If Not DataRow!Numproc Is DBNull.Value Then
                        NumProc = DataRow!Numproc
                    End If
                    If Not DataRow!Nome Is DBNull.Value Then
                        LNome = DataRow!Nome
                    End If
                    ' Any value other than "S" after trimming, including an empty string, leaves
                    ' the employee marked as not a teacher.
                    If Not DataRow!Docente Is DBNull.Value Then
                        If Trim(DataRow!Docente) = "S" Then
                            LDocente = True
                        End If
                    End If

                    'ESTAMOS A PROCURAR NO MÊS ANTERIOR SE ESTE PK_PESSOAL TEM ESTE DESCONTO
                    If dtDescontosMesAnterior.Select("PK_Pessoal = " & Pk_Pessoal & " AND PK_Desconto = " & IDDesconto & "").Length = 0 Then
                        ' The first name is used as is, and later ones are appended with "; ". For
                        ' example, two new discounts A and B give "A; B".
                        If Trim(StrDespProcessar) = "" Then
                            StrDespProcessar = f_Desconto
                        Else
                            StrDespProcessar = StrDespProcessar & "; " & f_Desconto
                        End If
                    End If

                Next
                ' Employees whose current discounts all existed last month produce no alert. The
                ' three numeric fields are always 0 in this check.
                If Not Trim(StrDespProcessar) = "" Then
                    ListaAlertas.Add(New DTOValidadorDadosFunc(PK_Vencimento, Pk_Pessoal, NumProc, LNome, LDocente, 0, 0, 0, StrDespProcessar))
                End If

            Next

            Return ListaAlertas
        End Function

#End Region

#Region "VALIDAÇÃO SE TODOS OS FUNCIONÁRIOS TIVERAM OS VENCIMENTOS PROCESSADOS"

        ''' <summary>
        ''' Flags employees who are not deleted, are active, are funded at this school and have
        ''' service-time rows for the relevant school year, but lack an active salary for a funding
        ''' source they have hours under. One alert is raised per missing funding source.
        ''' </summary>
        Private Function Check_VencimentosNaoProcessados(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim ListaAlertas As New List(Of DTOValidadorDadosFunc)
            Dim Util As New UtilService()

            Dim ListaAnosParaLigarApessoalTempoServico As String = ""
            ' Matches service time against both the calendar year and the school-year label. For
            ' example, Mes 10 with Ano 2020 gives ('2020', '2020/21'), and Mes 3 with Ano 2021
            ' gives ('2021', '2020/21'). Month values outside 9 to 12 always take the Case Else
            ' branch.
            Select Case Mes
                Case 9, 10, 11, 12
                    ListaAnosParaLigarApessoalTempoServico = "('" & Ano & "', '" & Ano & "/" & Mid(Ano + 1, 3, 2) & "')"

                Case Else
                    ListaAnosParaLigarApessoalTempoServico = "('" & Ano & "', '" & Ano - 1 & "/" & Mid(Ano, 3, 2) & "')"
            End Select

            'EM QUE OS FUNCIONÁRIOS ACTIVOS E ABONADOS DA ESCOLA, NÃO TIVERAM OS VENCIMENTOS PROCESSADOS.
            Dim StrSql As String
            ' MAX is taken over all matching service rows for a person. A funding source counts as
            ' used if any of those rows has a nonzero value for it.
            StrSql = "SELECT " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " _
                  & "MAX(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.HorarioFonteFinanc111 & ") AS FF111, MAX(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.HorarioFonteFinanc242 & ") AS FF242, MAX(" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.HorarioFonteFinanc123 & ") AS FF123, " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & " " _
                  & "FROM " & Tables.PessoalTempoServico & " INNER JOIN " _
                  & Tables.Pessoal & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & " " _
                  & "WHERE (" & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Deleted & " = 0) AND (" & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Activo & " <> 0) AND (" & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.AbonadoNestaEscola & " <> 0) AND (" & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.AnoDescricao & " IN " & ListaAnosParaLigarApessoalTempoServico & ") " _
                  & "GROUP BY " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & " " _
                  & "ORDER BY " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome

            ' Takes no parameters, because the school-year list is written directly into the SQL
            ' text.
            Dim dtPessoal As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.EmptyParam)

            ' Only salary rows with a nonzero Actividade count as processed. An inactive salary
            ' for the right funding source still raises an alert.
            StrSql = "SELECT " & Vencimento.Columns.Fk_Pessoal & ", " & Vencimento.Columns.Nome & ", " & Vencimento.Columns.FonteFinanciamento & " " _
                  & "FROM " & Tables.Vencimento & " " _
                  & "WHERE (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Actividade & " <> 0)"
            ' Loaded once and filtered per employee in memory, rather than queried once per
            ' person.
            Dim dtVencimentos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            ' Rows arrive ordered by name, so the alerts come out in name order.
            For Each DataRow As DataRow In dtPessoal.Rows
                Dim FF111 As Integer = 0, FF123 As Integer = 0, FF242 As Integer = 0
                Dim Pk_Pessoal As Integer = 0
                Dim LNome As String = ""
                Dim NumProc As Integer = 0
                Dim LDocente As Boolean = False

                If Not DataRow!FF111 Is DBNull.Value Then
                    FF111 = DataRow!FF111
                End If
                If Not DataRow!FF123 Is DBNull.Value Then
                    FF123 = DataRow!FF123
                End If
                If Not DataRow!FF242 Is DBNull.Value Then
                    FF242 = DataRow!FF242
                End If

                If Not DataRow!Pk_Pessoal Is DBNull.Value Then
                    Pk_Pessoal = DataRow!Pk_Pessoal
                End If
                If Not DataRow!Numproc Is DBNull.Value Then
                    NumProc = DataRow!Numproc
                End If
                If Not DataRow!Nome Is DBNull.Value Then
                    LNome = DataRow!Nome
                End If
                If Not DataRow!Docente Is DBNull.Value Then
                    If Trim(DataRow!Docente) = "S" Then
                        LDocente = True
                    End If
                End If

                ' The three funding sources are checked independently, so one employee can produce
                ' up to three alerts. The salary key in the alert is 0 because no salary row was
                ' found.
                If FF111 <> 0 Then
                    ' The code to match is taken from FFService for the year. The alert text shows
                    ' the same code after "FF ".
                    If dtVencimentos.Select("FK_Pessoal = " & Pk_Pessoal & " AND FonteFinanciamento = " & FFService.GetFF_111(Ano, "") & "").Length = 0 Then
                        'NÂO TEM O VENCIMENTO PROCESSADO
                        ListaAlertas.Add(New DTOValidadorDadosFunc(0, Pk_Pessoal, NumProc, LNome, LDocente, 0, 0, 0, "FF " & FFService.GetFF_111(Ano, "") & ""))
                    End If
                End If

                If FF123 <> 0 Then
                    ' Unlike the other two sources, this code is looked up using the month as well
                    ' as the year.
                    If dtVencimentos.Select("FK_Pessoal = " & Pk_Pessoal & " AND FonteFinanciamento = " & FFService.GetFF_123(Ano, Mes, "") & "").Length = 0 Then
                        'NÂO TEM O VENCIMENTO PROCESSADO
                        ListaAlertas.Add(New DTOValidadorDadosFunc(0, Pk_Pessoal, NumProc, LNome, LDocente, 0, 0, 0, "FF " & FFService.GetFF_123(Ano, Mes, "") & ""))
                    End If
                End If

                If FF242 <> 0 Then
                    ' This code comes from UtilVencimentosService and depends only on the year.
                    If dtVencimentos.Select("FK_Pessoal = " & Pk_Pessoal & " AND FonteFinanciamento = " & UtilVencimentosService.GetFF242(Ano) & "").Length = 0 Then
                        'NÂO TEM O VENCIMENTO PROCESSADO
                        ListaAlertas.Add(New DTOValidadorDadosFunc(0, Pk_Pessoal, NumProc, LNome, LDocente, 0, 0, 0, "FF " & UtilVencimentosService.GetFF242(Ano) & ""))
                    End If
                End If

            Next

            Return ListaAlertas
        End Function

#End Region


#Region "VALIDAÇÃO VENCIMENTOS PROCESSADOS ONDE NÃO TENHAM SIDO APLICADAS TAXAS DE REDUÇÃO"

        ''' <summary>
        ''' Recalculates each processed salary that was stored with a zero pay reduction rate and
        ''' whose total allowances reach the minimum reference amount. It raises an alert with the
        ''' percentage for every salary where the recalculated rate is not zero.
        ''' </summary>
        Private Function Check_VencimentosSemTaxaDeReducaoSalarial(IDEscola As Integer, Ano As Integer, Mes As Integer, Angola As Boolean, NIFEscola As String) As List(Of DTOValidadorDadosFunc)
            Dim ListaAlertas As New List(Of DTOValidadorDadosFunc)
            Dim Util As New UtilService()
            Dim VencimentosService As New VencimentosService()

            Dim RubricasVencimentosService As New RubricasVencimentosService()

            'Para transitar vencimentos em processamento duma pessoa de 2016/2017 para 2017/2018
            If Ano > 2016 Then
                ' Years after 2016 are never checked and always give an empty list.
                Return ListaAlertas
            ElseIf Ano = 2016 Then
                ' In 2016, the listed month values also skip the check. Other 2016 months and all
                ' earlier years continue.
                If {10, 11, 12, 210, 211, 212, 310, 311, 312}.Contains(Mes) Then
                    Return ListaAlertas
                End If
            End If

            'SE NÂO TIVER NENHUMA RUBRICA DE VENCIMENTO PARA APLICAR TAXA DE REDUÇÃO DEFINIDA, NÃO PAZZAMOS.
            If RubricasVencimentosService.GetListaRubricasAplicarTaxaReducao(IDEscola).Count = 0 Then
                ' With no salary rubrics set up to receive the reduction, no salary is checked.
                Return ListaAlertas
            End If

            ' The threshold depends on the year and month. Salaries whose TotalAbonos falls below
            ' it are left out by the query.
            Dim ValorMinimoReferencia As Double = UtilVencimentosService.GetValorMinimoReferenciaAplicacaoTaxaReducao(Ano, Mes)

            Dim StrSql As String
            'Todos os vencimentos dos funcionários em que não tenha sido cobrada taxa de redução
            StrSql = "SELECT " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ", " & Tables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Docente & "  " _
                  & "FROM " & Tables.Vencimento & " INNER JOIN " _
                  & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Pk_Pessoal & " " _
                  & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano ) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Vencimento & "." & Vencimento.Columns.TaxaReducaoSalarial & " = 0) AND (" & Tables.Vencimento & "." & Vencimento.Columns.TotalAbonos & " >= " & Replace(ValorMinimoReferencia, ",", ".") & ")  " _
                  & "ORDER BY " & Tables.Pessoal & "." & PessoalDal.Pessoal.Columns.Nome & " "

            ' The threshold is written into the SQL text with any comma turned into a dot, so a
            ' value such as 1500,5 becomes 1500.5. The school, year and month are passed as
            ' parameters.
            Dim dtPessoal As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            For Each DataRow As DataRow In dtPessoal.Rows
                Dim LFF As Integer = 0
                Dim PK_Vencimento As Integer = 0
                Dim Pk_Pessoal As Integer = 0
                Dim LNome As String = ""
                Dim NumProc As Integer = 0
                Dim LDocente As Boolean = False

                If Not DataRow!Pk_Vencimento Is DBNull.Value Then
                    PK_Vencimento = DataRow!Pk_Vencimento
                End If
                If Not DataRow!Pk_Pessoal Is DBNull.Value Then
                    Pk_Pessoal = DataRow!Pk_Pessoal
                End If
                If Not DataRow!Numproc Is DBNull.Value Then
                    NumProc = DataRow!Numproc
                End If
                If Not DataRow!Nome Is DBNull.Value Then
                    LNome = DataRow!Nome
                End If
                If Not DataRow!Docente Is DBNull.Value Then
                    If Trim(DataRow!Docente) = "S" Then
                        LDocente = True
                    End If
                End If

                ' The funding source of the stored salary is passed on, so the salary is rebuilt
                ' for that same source.
                If Not DataRow!FonteFinanciamento Is DBNull.Value Then
                    LFF = DataRow!FonteFinanciamento
                End If

                'PROCURAR VENCIMENTO DESTES FUNCIONÁRIOS E VERIFICAR QUE A TAXA DE REDUÇÃO ESTÁ A 0... SE TIVER ADICIMAR COMO ERRO
                Dim dtVencimento As DTOVencimento = VencimentosService.DaVencimentoFuncionario(IDEscola, Pk_Pessoal, Ano, Mes, LFF, 0, 0, True, "", PK_Vencimento, "", False, -1, Angola, 0, NIFEscola, False)
                ' Works out the rate from the rebuilt salary's allowances, main rubric, SFN,
                ' sickness and end-of-service figures. The salary itself comes from
                ' DaVencimentoFuncionario on the line above, using this row's salary key and the
                ' school's settings.
                Dim TaxaReducao As Double = VencimentosService.DaTaxaReducaoVencimento(Ano, Mes, dtVencimento.Vencimentos_Abonos, dtVencimento.Vencimento_RubricaPrincipal, dtVencimento.Vencimento_SFN, dtVencimento.Vencimento_Doenca, dtVencimento.Vencimento_CessacaoFunc, True)
                ' Only a nonzero recalculated rate is reported, because the stored rate is already
                ' known to be 0 from the query.
                If TaxaReducao <> 0 Then
                    ' The rate is stored as a fraction and multiplied by 100 for display. For
                    ' example, 0.035 is shown as a reduction of 3.5%.
                    ListaAlertas.Add(New DTOValidadorDadosFunc(PK_Vencimento, Pk_Pessoal, NumProc, LNome, LDocente, 0, 0, 0, "Taxa Redução de " & UtilService.Arredonda(TaxaReducao * 100, 5) & "%"))
                End If

            Next

            ' Empty when no salary matched the query or every recalculated rate was 0.
            Return ListaAlertas
        End Function

#End Region

    End Class
End Namespace
