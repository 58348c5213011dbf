' Reads and maintains discount guides (GuiasVencimento rows) linked to salary sheets. It computes
' totals of issued or paid guide amounts per year, month and funding source, checks and allocates
' guide numbers, creates guides in bulk from salary-sheet discounts, saves edits and deletes
' guides. Each query is built as SQL text from the generated table and column names, with values
' bound as @-parameters and run through SQL.Q on the Pessoal connection. Guide numbers are shared
' with accounting, so the numbering methods consult ContabilidadeService as well as this table.
' Changes to an existing guide are written to GuiasVencimentosLOG before the row is altered, so
' the log keeps the earlier values.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.Utils
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace Pessoal

    ''' <summary>
    ''' Objecto de serviços para Folhas Vencimentos
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class UtilVencimentosFolhas


        ''' <summary>
        ''' Sums Valor of guides issued for FonteFinanc in year Ano. Both AnoCivil and the year of
        ''' DataGuia must equal Ano, and a non-zero Mes also requires DataGuia's month to equal Mes.
        ''' The inner join to Desconto leaves out any guide whose Fk_Desconto has no matching
        ''' Desconto row. Returns 0 when nothing matches.
        ''' </summary>
        Public Function GetValorTotalGuiasMesAno(ByVal IDEscola As Integer, _
                                                 ByVal Ano As Integer, _
                                                 ByVal Mes As Integer, _
                                                 ByVal FonteFinanc As Integer) As Double
            Dim objUtilService As New UtilService
            Dim strSQL As String = ""
            Dim Item As Double = 0
            Dim dt As DataTable

            strSQL = "SELECT " _
                    & "SUM(" & Tables.GuiasVencimento & "." & GuiasVencimento.Columns.Valor & ") AS Total "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "

            strSQL &= "INNER JOIN " & Tables.Desconto & " ON " & GuiasVencimento.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " "

            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) "
            ' Mes = 0 totals the whole year. For example, Mes = 3 appends MONTH(DataGuia) = 3,
            ' while Mes = 0 appends nothing. @Mes is bound in every case but only referenced when
            ' this clause is present.
            If Mes <> 0 Then
                strSQL &= "And (MONTH(" & GuiasVencimento.Columns.DataGuia & ") = @Mes) "
            End If

            ' SQL.Q takes the first parameter on its own and the rest as an array; each parameter
            ' name matches an @ placeholder in strSQL.
            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc), SQL.Parameter(Of Integer)("Mes", Mes)})

            ' SUM over no rows returns one row holding NULL, so the DBNull test is what leaves
            ' Item at 0 for an empty period; the row-count test covers a result with no row at
            ' all.
            If dt.Rows.Count > 0 Then
                If dt.Rows(0)(0) IsNot DBNull.Value Then
                    ' The raw sum is passed to UtilService.Arredonda with 2 as its second argument
                    ' before being returned.
                    Item = UtilService.Arredonda(CDbl(dt.Rows(0)(0)), 2)
                End If
            End If

            Return Item
        End Function

        ''' <summary>
        ''' Same total as GetValorTotalGuiasMesAno, but selected by payment. The year, and for a
        ''' non-zero Mes the month, come from DataPagamento, and AnoCivil is not filtered, so a
        ''' guide issued in one year and paid in the next counts in the year of payment. A guide
        ''' whose DataPagamento is NULL gives NULL from YEAR, never matches, and so only paid guides
        ''' are summed.
        ''' </summary>
        Public Function GetValorTotalGuiasPagasMesAno(ByVal IDEscola As Integer, _
                                                      ByVal Ano As Integer, _
                                                      ByVal Mes As Integer, _
                                                      ByVal FonteFinanc As Integer) As Double
            Dim objUtilService As New UtilService
            Dim strSQL As String = ""
            Dim Item As Double = 0
            Dim dt As DataTable

            strSQL = "SELECT " _
                    & "SUM(" & Tables.GuiasVencimento & "." & GuiasVencimento.Columns.Valor & ") AS Total "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "

            strSQL &= "INNER JOIN " & Tables.Desconto & " ON " & GuiasVencimento.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " "

            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataPagamento & ") = @Ano) "
            If Mes <> 0 Then
                strSQL &= "And (MONTH(" & GuiasVencimento.Columns.DataPagamento & ") = @Mes) "
            End If

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc), SQL.Parameter(Of Integer)("Mes", Mes)})

            If dt.Rows.Count > 0 Then
                If dt.Rows(0)(0) IsNot DBNull.Value Then
                    Item = UtilService.Arredonda(CDbl(dt.Rows(0)(0)), 2)
                End If
            End If

            Return Item
        End Function

        ''' <summary>
        ''' Totals one per-funding-source share column instead of Valor. The query has no
        ''' FonteFinanciamento condition and no Desconto join, so it sums the chosen share over
        ''' every guide issued in the period, whatever fonte the guide itself is filed under. The
        ''' year rule and the Mes = 0 rule match GetValorTotalGuiasMesAno.
        ''' </summary>
        Public Function GetValorTotalGuiasMesAnoPelaFF(ByVal IDEscola As Integer, _
                                                       ByVal Ano As Integer, _
                                                       ByVal Mes As Integer, _
                                                       ByVal FonteFinanc As Integer) As Double
            Dim objUtilService As New UtilService
            Dim strSQL As String = ""
            Dim Item As Double = 0
            Dim dt As DataTable
            Dim FFValor As String = ""

            ' Select Case compares FonteFinanc with the codes FFService.GetFF_111 and
            ' UtilVencimentosService.GetFF242 return for Ano, in that order. A value matching
            ' neither falls to FF123Valor. The column name comes from generated metadata rather
            ' than from the caller, which is why it is concatenated into the SQL.
            Select Case FonteFinanc
                Case FFService.GetFF_111(Ano, "")
                    FFValor = GuiasVencimento.FF111ValorColumn.QualifiedName
                Case UtilVencimentosService.GetFF242(Ano)
                    FFValor = GuiasVencimento.FF242ValorColumn.QualifiedName
                Case Else
                    FFValor = GuiasVencimento.FF123ValorColumn.QualifiedName
            End Select

            strSQL = "SELECT " _
                    & "SUM(" & FFValor & ") AS Total "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "

            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) "
            If Mes <> 0 Then
                strSQL &= "And (MONTH(" & GuiasVencimento.Columns.DataGuia & ") = @Mes) "
            End If

            ' Only Ano and Mes are bound, since this SQL text has no @FonteFinanc placeholder.
            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("Mes", Mes)})

            If dt.Rows.Count > 0 Then
                If dt.Rows(0)(0) IsNot DBNull.Value Then
                    Item = UtilService.Arredonda(CDbl(dt.Rows(0)(0)), 2)
                End If
            End If

            Return Item
        End Function

        ''' <summary>
        ''' Paid-guide counterpart of GetValorTotalGuiasMesAnoPelaFF. It uses the same column choice
        ''' but filters only by the year, and the optional month, of DataPagamento, with no
        ''' AnoCivil, fonte or Desconto condition.
        ''' </summary>
        Public Function GetValorTotalGuiasPagasMesAnoPelaFF(ByVal IDEscola As Integer, _
                                                            ByVal Ano As Integer, _
                                                            ByVal Mes As Integer, _
                                                            ByVal FonteFinanc As Integer) As Double
            Dim objUtilService As New UtilService
            Dim strSQL As String = ""
            Dim Item As Double = 0
            Dim dt As DataTable
            Dim FFValor As String = ""

            Select Case FonteFinanc
                Case FFService.GetFF_111(Ano, "")
                    FFValor = GuiasVencimento.FF111ValorColumn.QualifiedName
                Case UtilVencimentosService.GetFF242(Ano)
                    FFValor = GuiasVencimento.FF242ValorColumn.QualifiedName
                Case Else
                    FFValor = GuiasVencimento.FF123ValorColumn.QualifiedName
            End Select

            strSQL = "SELECT " _
                    & "SUM(" & FFValor & ") AS Total "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "

            ' Guides with no DataPagamento drop out here, because YEAR of NULL never equals @Ano.
            strSQL &= "WHERE " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataPagamento & ") = @Ano) "
            If Mes <> 0 Then
                strSQL &= "And (MONTH(" & GuiasVencimento.Columns.DataPagamento & ") = @Mes) "
            End If

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("Mes", Mes)})

            If dt.Rows.Count > 0 Then
                If dt.Rows(0)(0) IsNot DBNull.Value Then
                    Item = UtilService.Arredonda(CDbl(dt.Rows(0)(0)), 2)
                End If
            End If

            Return Item
        End Function

        ''' <summary>
        ''' Deletes a guide after logging it under TipoLOG, passing its current values as both the
        ''' initial and the new values. If GuiaExportadaIGEFENoMes holds a non-zero value, the row
        ''' is kept with every amount zeroed and DeletedOn/DeletedBy set. If the marker is null or
        ''' 0, the row is removed through ActiveRecord Delete. The log is written before either path
        ''' so it records the amounts before any zeroing.
        ''' </summary>
        Public Sub ApagaGuiaDescontoVencimento(ByVal IDGuia As Integer, ByVal TipoLOG As String, ByVal Utilizador As String)
            Dim C As New GuiasVencimento(IDGuia)
            Dim DT As String = ""
            Dim DR As String = ""

            ' The payment date goes into the log as a zero-padded day-month-year string and stays
            ' empty when the guide has none. The IRS income type likewise stays empty when its
            ' column holds DBNull.
            If C.DataPagamentoHasValue Then
                DT = C.DataPagamento.To_ddmmyyyy_ZeroPadded
            End If

            If C.TipoRendimentoIRS IsNot DBNull.Value Then
                DR = C.TipoRendimentoIRS
            End If

            ' Insere Registo LOG
            InsereRegistoGuiaVencimentosLOG(TipoLOG, _
                                            C.Pk_GuiaVencimento, C.Fk_Escola, C.AnoCivil, C.FonteFinanciamento, C.Fk_Desconto, C.Descricao, _
                                            C.DataGuia, C.NumeroGuia, C.Valor, DT, _
                                            C.DataGuia, C.NumeroGuia, C.Valor, DT, _
                                            C.RegistoManual, DR, Utilizador)

            If C.GuiaExportadaIGEFENoMesHasValue Then
                If C.GuiaExportadaIGEFENoMes <> 0 Then
                    ' Como já não é a primeira vez que foi exportada para o IGEFE no mês, apenas coloca o valor inicialmente a zeros, porque NÃO SE PODEM ELIMINAR MAIS
                    ' Tb não se pode alterar a Data da Guia, nem o Nr da Guia
                    C.Valor = 0
                    C.FF111Valor_D = 0
                    C.FF111Valor_Nd = 0
                    C.FF111Valor = 0
                    C.FF123Valor_D = 0
                    C.FF123Valor_Nd = 0
                    C.FF123Valor = 0
                    C.FF242Valor_D = 0
                    C.FF242Valor_Nd = 0
                    C.FF242Valor = 0
                    C.FF153Valor_D = 0
                    C.FF153Valor_Nd = 0
                    C.FF153Valor = 0

                    ' Para enviar o item no ficheiro, mas com valor a ZEROS
                    ' Desta forma, desmarca o checkBox na Grelha, que por sua vez tira a totalização do Encargo da Escola
                    C.DeletedOn = Date.Now
                    C.DeletedBy = Utilizador
                    ' The row survives with its Pk, DataGuia and NumeroGuia. The number queries in
                    ' this file have no DeletedOn condition, so the zeroed guide still counts when
                    ' numbers are checked or the highest number is sought.
                    C.Save(Utilizador)
                Else
                    SubSonic.ActiveRecord(Of GuiasVencimento).Delete(IDGuia)
                End If
            Else
                ' A guide whose export marker has no value is hard-deleted exactly like one marked
                ' 0.
                SubSonic.ActiveRecord(Of GuiasVencimento).Delete(IDGuia)
            End If
        End Sub

        ''' <summary>
        ''' Returns True when at least one guide has AnoCivil and DataGuia year equal to Ano, fonte
        ''' FonteFinanc, and DataGuia in the month being asked about. MesGuia values above 12 encode
        ''' an additional month. For those, GetMesNormalDoMesAdicional maps the value to the
        ''' calendar month compared with DataGuia, and MesAdicional must also equal MesGuia.
        ''' </summary>
        Public Function VerificaJaTemGuiasNoAnoMesFF(ByVal IDEscola As Integer, _
                                                     ByVal Ano As Integer, _
                                                     ByVal MesGuia As Integer, _
                                                     ByVal FonteFinanc As Integer) As Boolean
            Dim strSQL As String = ""
            Dim dt As DataTable
            Dim objUtilService As New UtilService
            Dim MesNormal As Integer = MesGuia

            If MesGuia > 12 Then
                MesNormal = UtilVencimentosService.GetMesNormalDoMesAdicional(MesGuia)
            End If

            strSQL = "SELECT " & GuiasVencimento.Columns.Pk_GuiaVencimento & " "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "
            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) And " _
                    & "(MONTH(" & GuiasVencimento.Columns.DataGuia & ") = @Mes) "

            ' For MesGuia of 12 or less there is no MesAdicional condition, so guides saved for an
            ' additional month that fall in the same calendar month also make the result True.
            If MesGuia > 12 Then
                strSQL &= "And " _
                        & "(" & GuiasVencimento.Columns.MesAdicional & " = @MesGuia) "
            End If

            ' Grouping on the primary key gives one row per matching guide; only whether a first
            ' row exists decides the result.
            strSQL &= "GROUP BY " & GuiasVencimento.Columns.Pk_GuiaVencimento

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("Mes", MesNormal), SQL.Parameter(Of Integer)("MesGuia", MesGuia), _
                        SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc)})

            If dt.Rows.Count = 0 Then Return False
            If dt.Rows(0)(0) Is DBNull.Value Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Devolve o último número da Guia, dentro do Ano e Fonte de Financiamento.
        ''' Este nº da Guia é contínuo, independentemente dos meses da Guia!
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="FonteFinanc"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Public Function DaUltimoNumeroGuia(ByVal IDEscola As Integer, _
                                           ByVal Ano As Integer, _
                                           ByVal FonteFinanc As Integer) As Integer
            ' Guide numbers are continuous across months and shared with accounting. The result is
            ' the higher of ContabilidadeService.GetUltimoNumeroGuia for the school and year and
            ' the highest NumeroGuia stored here for Ano and FonteFinanc. For example, 40 from
            ' accounting and 37 here returns 40.
            Dim strSQL As String = ""
            Dim dt As DataTable
            Dim objUtilService As New UtilService
            Dim objContService As New ContabilidadeService
            Dim NrUltimoLancGuia As Integer = objContService.GetUltimoNumeroGuia(IDEscola, Ano)
            Dim NrUltimoGuiaSalarios As Integer
            Dim NrUltimo As Integer

            strSQL = "SELECT MAX(" & GuiasVencimento.Columns.NumeroGuia & ") AS Ultimo "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "
            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) "

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc)})

            ' No row or a NULL MAX, meaning no guides, counts as 0 for this side. With nothing in
            ' either source the method returns 0.
            If dt.Rows.Count = 0 Then
                NrUltimoGuiaSalarios = 0
            ElseIf dt.Rows(0)(0) Is DBNull.Value Then
                NrUltimoGuiaSalarios = 0
            Else
                NrUltimoGuiaSalarios = CInt(dt.Rows(0)(0))
            End If

            ' Devolve o mais alto dos dois
            If NrUltimoLancGuia > NrUltimoGuiaSalarios Then
                ' A tie takes the Else branch, which yields the same number.
                NrUltimo = NrUltimoLancGuia
            Else
                NrUltimo = NrUltimoGuiaSalarios
            End If

            Return NrUltimo
        End Function

        ''' <summary>
        ''' This overload looks only at this table and ignores accounting. It returns the highest
        ''' NumeroGuia among guides whose DataGuia month is strictly before Mes. Mes = 5 considers
        ''' January to April, and Mes = 1 matches nothing and returns 0.
        ''' </summary>
        Public Function DaUltimoNumeroGuia(ByVal IDEscola As Integer, _
                                           ByVal Ano As Integer, _
                                           ByVal Mes As Integer, _
                                           ByVal FonteFinanc As Integer) As Integer
            Dim strSQL As String = ""
            Dim dt As DataTable
            Dim objUtilService As New UtilService
            Dim Ultimo As Integer

            strSQL = "SELECT MAX(" & GuiasVencimento.Columns.NumeroGuia & ") AS Ultimo "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "
            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) And " _
                    & "(MONTH(" & GuiasVencimento.Columns.DataGuia & ") < @Mes) "

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc)})

            If dt.Rows.Count = 0 Then
                Ultimo = 0
            ElseIf dt.Rows(0)(0) Is DBNull.Value Then
                Ultimo = 0
            Else
                Ultimo = CInt(dt.Rows(0)(0))
            End If

            Return Ultimo
        End Function

        ''' <summary>
        ''' Returns True when NumeroGuia is already taken, either in accounting or by a different
        ''' guide for Ano and FonteFinanc. The accounting check receives only school, year and
        ''' number, so a match there counts whatever the fonte and skips the local query. IDGuia
        ''' excludes the guide being edited, so re-saving a guide with its own number is not seen as
        ''' a clash.
        ''' </summary>
        Public Function VerificaNumeroGuiaJaExiste(ByVal IDGuia As Integer, _
                                                   ByVal IDEscola As Integer, _
                                                   ByVal Ano As Integer, _
                                                   ByVal FonteFinanc As Integer, _
                                                   ByVal NumeroGuia As Integer) As Boolean
            Dim strSQL As String = ""
            Dim dt As DataTable
            Dim objUtilService As New UtilService
            Dim objContService As New ContabilidadeService

            ' Verifica se, para este Ano, já existe algum com este Nº na Contabilidade
            ' Pq pode já ter sido criado o Lançamento e a Guia corrspondente!
            If objContService.CheckNumeroGuiaJaExiste(IDEscola, Ano, NumeroGuia) Then
                Return True
            End If

            strSQL = "SELECT " & GuiasVencimento.Columns.Pk_GuiaVencimento & " "
            strSQL &= "FROM " & Tables.GuiasVencimento & " "
            strSQL &= "WHERE " _
                    & "(" & GuiasVencimento.Columns.Pk_GuiaVencimento & " <> @IDGuia) And " _
                    & "(" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And " _
                    & "(YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) And " _
                    & "(" & GuiasVencimento.Columns.NumeroGuia & " = @NumeroGuia) "
            strSQL &= "GROUP BY " & GuiasVencimento.Columns.Pk_GuiaVencimento

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("NumeroGuia", NumeroGuia), SQL.Parameter(Of Integer)("IDGuia", IDGuia), _
                        SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc)})

            ' Any matching row means a second guide already carries this number.
            If dt.Rows.Count = 0 Then Return False
            If dt.Rows(0)(0) Is DBNull.Value Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Returns the highest NumeroFolha among FolhasVencimentosDescricao rows whose parent
        ''' FolhasVencimento has this Ano and IDEscola. Returns 0 when there are none. Unlike the
        ''' guide queries, this one does filter by school.
        ''' </summary>
        Public Function GetUltimoNumeroFolha(ByVal IDEscola As Integer, _
                                             ByVal Ano As Integer) As Integer
            Dim strSQL As String = ""
            Dim dt As DataTable
            Dim objUtilService As New UtilService

            strSQL = "SELECT MAX(" & FolhasVencimentosDescricao.Columns.NumeroFolha & ") AS Ultimo "
            strSQL &= "FROM " & Tables.FolhasVencimentosDescricao & " INNER JOIN " _
                    & Tables.FolhasVencimento & " ON " _
                    & FolhasVencimentosDescricao.Columns.Fk_FolhaVencimentos & " = " _
                    & FolhasVencimento.Columns.Pk_FolhasVencimentos & " "
            strSQL &= "WHERE " _
                    & "(" & FolhasVencimento.Columns.Ano & " = @Ano) And " _
                    & "(" & FolhasVencimento.Columns.Fk_Escola & " = @IDEscola) "

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, _
                       SQL.Parameter(Of Integer)("Ano", Ano), _
                       {SQL.Parameter(Of Integer)("IDEscola", IDEscola)})

            If dt.Rows.Count = 0 Then
                Return 0
            ElseIf dt.Rows(0)(0) Is DBNull.Value Then
                Return 0
            Else
                Return CInt(dt.Rows(0)(0))
            End If
        End Function

        ''' <summary>
        ''' Cria automaticamente GuiasDescontos (GuiasVencimento) por cada desconto das Folhas de Vencimentos, para o Ano/Mes, baseado na DataGuia e Nr Inicial passados.
        ''' Estas Guias têm o 'RegistoManual = 0' para identificar que foram lançadas automaticamente, com base nas tabela "FolhasVencimentos...", 
        ''' para quando se run o RECALCULAR a totalização das Guias, sem considerar as "Folhas..."
        ''' </summary>
        ''' <param name="IDEscola">ID da Escola/APCE</param>
        ''' <param name="Ano">Ano em que a folha está inserida</param>
        ''' <param name="Mes">Mês da Folha de Vencimento</param>
        ''' <param name="LFonteFinanc">Lista de Fontes de Financiamento a considerar</param>
        ''' <param name="DataGuia">Data da Guia de Descontos criada</param>
        ''' <param name="NumeroGuiaInicial"></param>
        ''' <param name="LogUtilizadorIP">É usado para registo no LOG da DB!</param>
        ''' <remarks></remarks>
        Public Sub CriaGuiasDescontoVencimentosAutomaticas(ByVal IDEscola As Integer, _
                                                           ByVal Ano As Integer, _
                                                           ByVal Mes As Integer, _
                                                           ByVal LFonteFinanc As List(Of Integer), _
                                                           ByVal DataGuia As Date, _
                                                           ByVal NumeroGuiaInicial As Integer, _
                                                           ByVal LogUtilizadorIP As String)
            Dim L As List(Of DTOGuiaDescontoVencimento)
            Dim I As Integer
            Dim n As Integer
            Dim NrGuia As Integer = NumeroGuiaInicial

            ' Each DTO returned becomes one guide, and its Valor_Guia and FF share values are
            ' copied unchanged. LFonteFinanc only influences this call.
            L = DaValoresDescontosFolhaVencimentos(IDEscola, Ano, Mes, LFonteFinanc, 0, "", True, True, True)

            ' Every guide created here is filed under the FF111 code for Ano, and the same code is
            ' used for the number-uniqueness check.
            n = FFService.GetFF_111(Ano, "")

            For Each d As DTOGuiaDescontoVencimento In L
                Dim GV As New GuiasVencimento(0)

                ' Pode ser que exista alguma Guia com o mesmo NR!
                ' Confirma que é único, senão altera-o para o seguinte que está em aberto!
                If VerificaNumeroGuiaJaExiste(0, IDEscola, Ano, n, NrGuia) Then
                    ' If the number is taken, the loop tries up to twenty following numbers and
                    ' stops at the first free one. For example, NumeroGuiaInicial 10 with 10 taken
                    ' and 11 free gives this guide 11, and the next guide starts checking at 12.
                    ' If all twenty are taken, NrGuia ends twenty higher and that number is used.
                    For I = 1 To 20
                        NrGuia += 1

                        If Not VerificaNumeroGuiaJaExiste(0, IDEscola, Ano, n, NrGuia) Then
                            Exit For
                        End If
                    Next
                End If

                GV.Fk_Escola = IDEscola
                ' AnoCivil comes from DataGuia rather than from Ano, so a guide dated in another
                ' year is filed under that year.
                GV.AnoCivil = DataGuia.Year
                GV.FonteFinanciamento = n
                GV.Fk_Desconto = d.FK_Desconto
                GV.Descricao = d._SiglaDesconto
                GV.DataGuia = DataGuia
                GV.NumeroGuia = NrGuia
                GV.Valor = d.Valor_Guia
                GV.DataPagamentoHasValue = False
                ' RegistoManual False marks the guide as automatically created.
                ' GravaGuiaDescontoVencimento only sets True on new rows, so it keeps this flag on
                ' later edits.
                GV.RegistoManual = False
                ' A month above 12 is an additional month and is stored in MesAdicional; regular
                ' months store 0, which is the value VerificaJaTemGuiasNoAnoMesFF relies on.
                If Mes > 12 Then
                    GV.MesAdicional = Mes
                Else
                    GV.MesAdicional = 0
                End If
                GV.FF111Valor_D = d._FF111ValorD
                GV.FF111Valor_Nd = d._FF111ValorND
                GV.FF111Valor = d._FF111Valor
                GV.FF123Valor_D = d._FF123ValorD
                GV.FF123Valor_Nd = d._FF123ValorND
                GV.FF123Valor = d._FF123Valor
                GV.FF242Valor_D = d._FF242ValorD
                GV.FF242Valor_Nd = d._FF242ValorND
                GV.FF242Valor = d._FF242Valor
                GV.FF153Valor_D = d._FF153ValorD
                GV.FF153Valor_Nd = d._FF153ValorND
                GV.FF153Valor = d._FF153Valor
                ' Starting the export marker at 0 means ApagaGuiaDescontoVencimento would delete
                ' this guide outright until the marker is changed.
                GV.GuiaExportadaIGEFENoMes = 0

                GV.TipoRendimentoIRS = d._TipoRendimentoIRS
                GV.Fk_Pessoal_Desconto = d._FKPessoalDesconto

                ' Each guide is saved before the next iteration. A later uniqueness check
                ' therefore sees it whenever its DataGuia falls in Ano.
                GV.Save(LogUtilizadorIP)

                ' Advance past the number just used, so consecutive discounts get consecutive
                ' numbers unless a clash pushes them further.
                NrGuia += 1
            Next
        End Sub

        ''' <summary>
        ''' Inserts or updates the guide keyed by R.PK_GuiaDescontoVencimento; a key with no stored
        ''' row leaves C new. For an existing guide, an "ALTEROU" log row records the stored values
        ''' as initial and R's values as new. The date strings in R go through
        ''' UtilService.CDateMinha.
        ''' </summary>
        Public Sub GravaGuiaDescontoVencimento(ByVal IDEscola As Integer, _
                                               ByVal Ano As Integer, _
                                               ByVal Mes As Integer, _
                                               ByVal FonteFinanc As Integer, _
                                               ByVal R As DTOGuiaDescontoVencimento, _
                                               ByVal Utilizador As String, _
                                               ByVal LogUtilizadorIP As String)
            Dim C As New GuiasVencimento(R.PK_GuiaDescontoVencimento)
            Dim n As Date

            ' The log must be written before the assignments below, because afterwards C would
            ' already hold the new values.
            If Not C.IsNew Then
                Dim DT As String = ""
                Dim DR As String = ""

                If C.DataPagamentoHasValue Then
                    DT = C.DataPagamento.To_ddmmyyyy_ZeroPadded
                End If

                If C.TipoRendimentoIRS IsNot DBNull.Value Then
                    DR = C.TipoRendimentoIRS
                End If

                InsereRegistoGuiaVencimentosLOG("ALTEROU", _
                                                C.Pk_GuiaVencimento, C.Fk_Escola, C.AnoCivil, C.FonteFinanciamento, C.Fk_Desconto, C.Descricao, _
                                                C.DataGuia, C.NumeroGuia, C.Valor, DT, _
                                                UtilService.CDateMinha(R.Data_Guia).Date, R.Numero_Guia, R.Valor_Guia, R.Data_Pagamento, _
                                                C.RegistoManual, DR, Utilizador)
            End If

            ' Data_Guia is parsed and .Date drops any time part. AnoCivil is then taken from this
            ' date, not from Ano, and FonteFinanciamento comes from FonteFinanc rather than from
            ' R.
            n = UtilService.CDateMinha(R.Data_Guia).Date
            ' Grava Guias Descontos Vencimentos

            C.Fk_Escola = IDEscola
            C.AnoCivil = n.Year
            C.FonteFinanciamento = FonteFinanc
            C.Fk_Desconto = R.FK_Desconto
            C.Descricao = R.Descricao_Guia
            C.DataGuia = n
            C.NumeroGuia = R.Numero_Guia
            C.Valor = R.Valor_Guia
            ' An empty Data_Pagamento clears the stored payment date. Any other value is parsed
            ' with CDateMinha, without removing the time part.
            If R.Data_Pagamento = "" Then
                C.DataPagamentoHasValue = False
            Else
                C.DataPagamento = UtilService.CDateMinha(R.Data_Pagamento)
            End If
            ' Only a new guide is marked manual and gets export marker 0. An existing guide keeps
            ' its RegistoManual and export marker, so an exported guide still follows the
            ' zero-and-keep path in ApagaGuiaDescontoVencimento.
            If C.IsNew Then
                C.RegistoManual = True
                C.GuiaExportadaIGEFENoMes = 0
            End If
            ' Same additional-month rule as in CriaGuiasDescontoVencimentosAutomaticas: Mes above
            ' 12 is stored, anything else stores 0.
            If Mes > 12 Then
                C.MesAdicional = Mes
            Else
                C.MesAdicional = 0
            End If
            C.FF111Valor_D = R._FF111ValorD
            C.FF111Valor_Nd = R._FF111ValorND
            C.FF111Valor = R._FF111Valor
            C.FF123Valor_D = R._FF123ValorD
            C.FF123Valor_Nd = R._FF123ValorND
            C.FF123Valor = R._FF123Valor
            C.FF242Valor_D = R._FF242ValorD
            C.FF242Valor_Nd = R._FF242ValorND
            C.FF242Valor = R._FF242Valor
            C.FF153Valor_D = R._FF153ValorD
            C.FF153Valor_Nd = R._FF153ValorND
            C.FF153Valor = R._FF153Valor

            C.TipoRendimentoIRS = R._TipoRendimentoIRS
            C.Fk_Pessoal_Desconto = R._FKPessoalDesconto

            C.Save(LogUtilizadorIP)
        End Sub

        ''' <summary>
        ''' Writes one GuiasVencimentosLOG row for a guide. The row holds the values before a change
        ''' (the …Inicial arguments) and after it, with TipoLog naming the action.
        ''' ApagaGuiaDescontoVencimento passes identical values for both sides.
        ''' </summary>
        Public Sub InsereRegistoGuiaVencimentosLOG(ByVal TipoLog As String, _
                                                   ByVal FK_GuiaVencimento As Integer, _
                                                   ByVal FK_Escola As Integer, _
                                                   ByVal AnoCivil As Integer, _
                                                   ByVal FF As Integer, _
                                                   ByVal FK_Desconto As Integer, _
                                                   ByVal Descricao As String, _
                                                   ByVal DataGuiaInical As Date, _
                                                   ByVal NumeroGuiaInicial As Integer, _
                                                   ByVal ValorInicial As Double, _
                                                   ByVal DataPagamentoInicial As String, _
                                                   ByVal DataGuia As Date, _
                                                   ByVal NumeroGuia As Integer, _
                                                   ByVal Valor As Double, _
                                                   ByVal DataPagamento As String, _
                                                   ByVal RegistoManual As Boolean, _
                                                   ByVal TipoRendimentoIRS As String, _
                                                   ByVal Utilizador As String)
            Dim L As New GuiasVencimentosLOG(0)

            L.TipoLog = TipoLog
            L.Fk_GuiaVencimento = FK_GuiaVencimento
            L.Fk_Escola = FK_Escola
            L.AnoCivil = AnoCivil
            L.FonteFinanciamento = FF
            L.Fk_Desconto = FK_Desconto
            L.Descricao = Descricao
            L.DataGuiaInical = DataGuiaInical
            L.NumeroGuiaInicial = NumeroGuiaInicial
            L.ValorInicial = ValorInicial
            L.DataPagamentoInicial = DataPagamentoInicial
            L.DataGuia = DataGuia
            L.NumeroGuia = NumeroGuia
            L.Valor = Valor
            L.DataPagamento = DataPagamento
            L.NumeroGuia = NumeroGuia
            L.DataPagamento = DataPagamento
            L.RegistoManual = RegistoManual
            L.TipoRendimentoIRS = TipoRendimentoIRS
            L.Utilizador = Utilizador

            ' Mid(Utilizador, 1, 50) passes at most the first 50 characters as the saving user,
            ' and a shorter name goes unchanged; the full Utilizador is still stored in the row.
            L.Save(Mid(Utilizador, 1, 50))
        End Sub


    End Class


End Namespace
