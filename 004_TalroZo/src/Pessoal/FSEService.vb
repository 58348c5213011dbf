' Reads payroll data from the personnel database and reshapes it for other callers: an employer
' contribution rate for one salary record, salary and allowance rows for a set of tax numbers, and
' trainer salary summaries built into an in-memory table. Most queries are SQL text with the month
' list and tax-number list concatenated in, while year, funding source and keys go in as
' parameters on the Pessoal provider connection. Lookups by identification number give an empty
' string or zero when no person matches. No state is kept between calls, because each method
' creates its own helpers and entity objects.
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace Pessoal
Public Class FSEService
    ''' <summary>
    ''' Sums three employer rates for one salary record, ADSE, CGA and SS, using only discounts of
    ''' the listed types. Each rate is overwritten, not added, so several rows of one type count
    ''' once and the last row wins. Example: year 2013, a nonzero CGA discount and a person SS rate
    ''' of 10 give 20 + 10 = 30.
    ''' </summary>
    Public Function DaTaxaDescontoInovarPessoal(idVencimento As Integer) As Double
        Dim ListaIDTipoDesconto As New List(Of Integer) 'Apenas os descontos deste tipo irão ser considerados
        Dim ser As New UtilService
        Dim UVS As New UtilVencimentosService
        ListaIDTipoDesconto.Add(3)  'Jovem Menor
        ListaIDTipoDesconto.Add(33) 'Jovem Menor [DL 69/A/2020]
        ListaIDTipoDesconto.Add(4)  'CGA
        ListaIDTipoDesconto.Add(12) 'SS
        ' The salary record gives the person key, and that person's own employer rates feed the
        ' CGA and SS branches.
        Dim objVencimento As New InovarDal.DALPESSOAL.Vencimento(idVencimento)
        Dim objPessoal As New InovarDal.DALPESSOAL.Pessoal(objVencimento.Fk_Pessoal)
        ' Vencimento is joined to VencimentosDesconto and then to Desconto. Ano and Mes come from
        ' the single salary record, so every returned row carries the same year and month.
        Dim dt As DataSet = DB.Select(Desconto.Columns.TipoDesconto, VencimentosDesconto.Columns.Valor, Vencimento.Columns.Fk_Pessoal, Vencimento.AnoColumn.QualifiedName, Vencimento.MesColumn.QualifiedName) _
            .From(Vencimento.Schema) _
            .InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
            .InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn) _
            .Where(Vencimento.Columns.Pk_Vencimento).IsEqualTo(idVencimento) _
            .And(Desconto.Columns.TipoDesconto).In(ListaIDTipoDesconto) _
            .ExecuteDataSet
        Dim valorSS As Double = 0
        Dim valorADSE As Double = 0
        Dim valorCGA As Double = 0
        For Each dr As DataRow In dt.Tables(0).Rows
            ' A null or unconvertible Valor becomes 0. Every branch below skips zero values, so
            ' such a row never sets a rate.
            Dim valor As Double = ser.TryGetValue(Of Double)(dr.Item("Valor"), 0)
            Dim ano As Integer = DataRows.Try(dr, "Ano", 0)
            Dim mes As Integer = DataRows.Try(dr, "Mes", 0)
            Select Case ser.TryGetValue(Of Integer)(dr.Item("TipoDesconto"), 0)
                Case 3, 33 'Jovem Menor
                    ' From 2015 onward the ADSE part is forced to 0 whatever the discount value.
                    If Not ano < 2015 Then
                        valorADSE = 0
                    Else
                        ' Before 2015, the ADSE rate comes from the yearly table for that year and
                        ' month, not from the person.
                        If Not valor = 0 Then
                            'Em vez de utilizar a taxa do pessoal, onde podem estar indicadas taxas mais recentes (p.ex. 2022), utilizar os valores das tabelas
                            'de forma a que a taxa utilizada a seguir à transição se venha a adequar sempre à taxa usada em cada ano
                            valorADSE = UVS.DaTaxaADSEEntidadePatronal(False, ano, mes)
                        End If
                    End If
                Case 4 'CGA
                    If Not valor = 0 Then
                        ' If the person has no CGA rate and the year is 2014 or later, CGA stays
                        ' 0.
                        If objPessoal.EntidadePatronalCGAHasValue Then valorCGA = objPessoal.EntidadePatronalCGA
                        ' Years before 2014 use 20 even when the person has a CGA rate set.
                        If ano < 2014 Then valorCGA = 20
                    End If
                Case 12 'SS
                    If Not valor = 0 Then
                        If objPessoal.EntidadePatronalSSHasValue Then
                            valorSS = objPessoal.EntidadePatronalSS
                        End If
                    End If
            End Select
        Next
        ' Fallback: the person's SS rate is used even when no nonzero SS discount row was found.
        If valorSS = 0 AndAlso objPessoal.EntidadePatronalSSHasValue Then
            valorSS = objPessoal.EntidadePatronalSS
        End If
        ' The sum is rounded to two decimals. With no matching rows and no SS rate on the person,
        ' the result is 0.
        Return Math.Round(valorADSE + valorCGA + valorSS, 2)
    End Function

    ''' <summary>
    ''' Returns one row per salary allowance whose economic classification is in the allowed list
    ''' and whose value is nonzero. The WHERE filters on TabelaRubricas and VencimentosAbonos, so
    ''' salaries with no such allowance drop out despite the outer joins. The school is fixed at 1,
    ''' and rows are ordered by name.
    ''' </summary>
    Public Function DaVencimentosInovarPessoal(ListaNIFProfessor As IEnumerable(Of String), Mes As Integer, Ano As Integer, FonteFinanciamento As Integer, VerTambemMesesAdicionais As Boolean) As DataTable
        ' The tax numbers become IN-list text that is concatenated into the SQL rather than passed
        ' as a parameter.
        Dim ListaNIF As String = UtilService.BuildIN(ListaNIFProfessor)
        Dim ClassificacoesPermitidas As String = "('010103 A0A0', '010103 A0B0', '010104 A0A0', '010104 A0B0', '010105 A0A0', '010105 A0B0', '010106 A0A0', '010106 A0B0', '010108 A0A0', '010108 A0B0')"
        Dim ser As New UtilService
        Dim ListaMeses As String = "(" & Mes & ")"
        If VerTambemMesesAdicionais Then
            ' Also matches month codes with 2, 3 or 4 prefixed to the month. Example: Mes = 5
            ' gives "(5, 25, 35, 45)".
            ListaMeses = "(" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & ")"
        End If
        Dim strSql As String = ""
        strSql = "SELECT Vencimentos.PK_Vencimento AS IDVencimento, Pessoal.NOME, Pessoal.CF, Vencimentos.VencimentoBase AS VencBase, Vencimentos.TotalAbonos, "
        strSql += "TabelaRubricas.Pk_TabelaRubrica AS IDClassificacao, TabelaRubricas.ClassificacaoEconomica AS ClassificacaoEcon, "
        ' When no payroll sheet matches the outer join, the sheet number is 0 instead of NULL.
        strSql += "CASE WHEN (FolhasVencimentosDescricao.NumeroFolha IS NULL) THEN 0 ELSE FolhasVencimentosDescricao.NumeroFolha END AS NumeroFolha, "
        strSql += "CAST(CASE WHEN (Pessoal.Docente = 'S') THEN 1 ELSE 0 END AS BIT) AS Docente, Vencimentos.Indice, Vencimentos.TotalReceber "
        strSql += "FROM Pessoal INNER JOIN "
        strSql += "Vencimentos ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal LEFT OUTER JOIN "
        strSql += "FolhasVencimentos LEFT OUTER JOIN "
        strSql += "FolhasVencimentosDescricaoRubricas RIGHT OUTER JOIN "
        strSql += "TabelaRubricas INNER JOIN "
        strSql += "VencimentosAbonos ON TabelaRubricas.Pk_TabelaRubrica = VencimentosAbonos.FK_Abono ON  "
        strSql += "FolhasVencimentosDescricaoRubricas.FK_Rubrica = TabelaRubricas.Pk_TabelaRubrica RIGHT OUTER JOIN "
        strSql += "FolhasVencimentosDescricao ON "
        strSql += "FolhasVencimentosDescricaoRubricas.FK_FolhaVencimentosDescricao = FolhasVencimentosDescricao.PK_FolhasVencimentosDescricao ON  "
        strSql += "FolhasVencimentos.PK_FolhasVencimentos = FolhasVencimentosDescricao.FK_FolhaVencimentos ON "
        strSql += "Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento And Vencimentos.FK_Escola = FolhasVencimentos.FK_Escola And "
        strSql += "Vencimentos.Ano = FolhasVencimentos.Ano And Vencimentos.Mes = FolhasVencimentos.Mes And "
        strSql += "Vencimentos.FonteFinanciamento = FolhasVencimentos.FonteFinanciamento "
        strSql += "WHERE (Vencimentos.Mes IN " & ListaMeses & ") "
        strSql += "AND (Vencimentos.Ano = @Ano) "
        strSql += "AND (Vencimentos.FK_Escola = 1) "
        strSql += "AND (Pessoal.CF IN " & ListaNIF & ") "
        strSql += "AND (TabelaRubricas.ClassificacaoEconomica IN " & ClassificacoesPermitidas & ") "
        ' A funding source of 0 means no filter, yet the parameter is still supplied below. An
        ' unused parameter is harmless to the query.
        If FonteFinanciamento <> 0 Then strSql += "AND (Vencimentos.FonteFinanciamento = @FonteFinanciamento) "
        strSql += "AND (VencimentosAbonos.Valor <> 0) "
        strSql += "ORDER BY Vencimentos.Nome"
        Return SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano), {SQL.Parameter(Of Integer)("FonteFinanciamento", FonteFinanciamento)})
    End Function

    ''' <summary>
    ''' Builds a summary table of salaries and meal subsidy per person. It first settles which
    ''' funding sources to read, then runs two queries per source: salary with meal subsidy, and
    ''' allowances by type. Each salary row is then turned into one output row, with its figures
    ''' adjusted by the allowance rules and the salary reduction rate.
    ''' </summary>
    Public Function DaVencimentosFormadoresInovarPessoal(ListaNIFProfessor As IEnumerable(Of String), Mes As Integer, Ano As Integer, FonteFinanciamento As Integer, VerTambemMesesAdicionais As Boolean) As DataTable
        Dim ListaNIF As String = UtilService.BuildIN(ListaNIFProfessor)
        Dim ser As New UtilService
        ' Output columns are filled by position at the end of the loop, so their order must match
        ' the Rows.Add call. NIF is Int32, so tax numbers must be numeric.
        Dim dttemp As New DataTable
        dttemp.Columns.Add("NIF", GetType(System.Int32))
        dttemp.Columns.Add("VencimentoMes", GetType(System.Double))
        dttemp.Columns.Add("SubsidioDia", GetType(System.Double))
        dttemp.Columns.Add("DiasUteis", GetType(System.Double))
        dttemp.Columns.Add("Total", GetType(System.Double))
        dttemp.Columns.Add("HorasSemanais", GetType(System.Double))
        dttemp.Columns.Add("TotalAbonos", GetType(System.Double))
        dttemp.Columns.Add("VencimentoBaseIndice", GetType(System.Double))
        dttemp.Columns.Add("Docente", GetType(System.Boolean))
        dttemp.AcceptChanges()
        Dim ListaMeses As String = "(" & Mes & ")"
        If VerTambemMesesAdicionais Then
            ListaMeses = "(" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & ")"
        End If
        Dim ListaFF As New List(Of Integer)
        ListaFF.Add(FonteFinanciamento)
        Dim strSql As String = ""
        ' With no funding source given, the distinct sources found for these people and months are
        ' used instead. If none is found, the list keeps the single 0 and the loop queries source
        ' 0.
        If FonteFinanciamento = 0 Then
            strSql = "SELECT distinct Vencimentos.FonteFinanciamento "
            strSql += "FROM Vencimentos INNER JOIN "
            strSql += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            strSql += "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes IN " & ListaMeses & ") AND (Pessoal.CF IN " & ListaNIF & ") "
            Dim dtFF As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano))
            If dtFF.Rows.Count > 0 Then ListaFF = dtFF.ColumnAsList("FonteFinanciamento")
        End If
        ' Rows from every funding source are appended, so a person paid from two sources gets two
        ' output rows.
        For Each FF As Integer In ListaFF
            strSql = "SELECT Pessoal.Docente, Vencimentos.HorarioSemanal, Vencimentos.HorarioCompleto, Vencimentos.VencimentoBase, Vencimentos.VencimentoHorario, Vencimentos.TotalAbonos, "
            strSql += "Vencimentos.TaxaReducaoSalarial, Pessoal.CF, VencimentosSubsidioRefeicao.DiasUteis, VencimentosSubsidioRefeicao.DiasFaltas, VencimentosSubsidioRefeicao.ValorDiasMenosFaltas, VencimentosSubsidioRefeicao.ValorTotalDias "
            strSql += "FROM Vencimentos INNER JOIN "
            strSql += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal LEFT OUTER JOIN "
            ' The LEFT join keeps salaries that have no meal subsidy row. Those columns arrive as
            ' DBNull and become 0 below.
            strSql += "VencimentosSubsidioRefeicao ON Vencimentos.PK_Vencimento = VencimentosSubsidioRefeicao.FK_Vencimento "
            strSql += "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes IN " & ListaMeses & ") AND (Vencimentos.FonteFinanciamento = @FF) AND (Pessoal.CF IN " & ListaNIF & ") "
            Dim dt As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano), {SQL.Parameter(Of Integer)("FF", FF)})

            strSql = "SELECT Pessoal.Docente, Pessoal.CF, TabelaRubricas.TipoAbono, VencimentosAbonos.Valor "
            strSql += "FROM Vencimentos INNER JOIN "
            strSql += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN "
            strSql += "VencimentosAbonos ON Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento INNER JOIN "
            strSql += "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica "
            strSql += "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes IN " & ListaMeses & ") AND (Vencimentos.FonteFinanciamento = @FF) AND (Pessoal.CF IN " & ListaNIF & ") "
            strSql += "ORDER BY Pessoal.CF, TabelaRubricas.TipoAbono "
            ' This allowance table is only filtered in memory with DataTable.Select, keyed by CF
            ' and TipoAbono.
            Dim dtab As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano), {SQL.Parameter(Of Integer)("FF", FF)})

            For Each dr As DataRow In dt.Rows
                Dim HorarioSemanal As Double = 0
                Dim HorarioCompleto As Double = 0
                Dim VencimentoBase As Double = 0
                Dim VencimentoHorario As Double = 0
                Dim TotalAbonos As Double = 0
                Dim TaxaReducao = 0.0
                Dim CF As Integer = 0
                Dim DiasUteis As Double = 0
                Dim DiasFaltas As Double = 0
                Dim ValorDiasMenosFaltas As Double = 0
                Dim ValorTotalDias As Double = 0
                ' Docente is True only when the trimmed value is exactly "S". A missing value
                ' counts as non-teaching.
                Dim Docente = If(Microsoft.VisualBasic.Trim(DataRows.Try(Of String)(dr, "Docente", "")) = "S", 1, 0) = 1

                If Not dr.Item("HorarioSemanal") Is System.DBNull.Value Then
                    HorarioSemanal = CDbl(dr.Item("HorarioSemanal"))
                End If
                If Not dr.Item("HorarioCompleto") Is System.DBNull.Value Then
                    HorarioCompleto = CDbl(dr.Item("HorarioCompleto"))
                End If
                If Not dr.Item("VencimentoBase") Is System.DBNull.Value Then
                    VencimentoBase = CDbl(dr.Item("VencimentoBase"))
                End If
                If Not dr.Item("VencimentoHorario") Is System.DBNull.Value Then
                    VencimentoHorario = CDbl(dr.Item("VencimentoHorario"))
                End If
                If Not dr.Item("TotalAbonos") Is System.DBNull.Value Then
                    TotalAbonos = CDbl(dr.Item("TotalAbonos"))
                End If
                If Not dr.Item("TaxaReducaoSalarial") Is System.DBNull.Value Then
                    TaxaReducao = CDbl(dr.Item("TaxaReducaoSalarial"))

                End If
                ' CInt throws an InvalidCastException if a stored tax number is not numeric.
                If Not dr.Item("CF") Is System.DBNull.Value Then CF = CInt(dr.Item("CF"))

                If Not dr.Item("DiasUteis") Is System.DBNull.Value Then DiasUteis = CDbl(dr.Item("DiasUteis"))
                If Not dr.Item("DiasFaltas") Is System.DBNull.Value Then DiasFaltas = CDbl(dr.Item("DiasFaltas"))
                If Not dr.Item("ValorDiasMenosFaltas") Is System.DBNull.Value Then ValorDiasMenosFaltas = CDbl(dr.Item("ValorDiasMenosFaltas"))
                If Not dr.Item("ValorTotalDias") Is System.DBNull.Value Then ValorTotalDias = CDbl(dr.Item("ValorTotalDias"))

                Dim vencimentoMes As Double = HorarioSemanal
                Dim TotalAbonoVencimentoBase = VencimentoHorario
                ' If the person has a nonzero type 8 allowance and a zero type 1 allowance, the
                ' base salary and the hourly amount are both zeroed. The filter covers every
                ' listed month for this CF, not only the current salary row.
                Dim drabonos = dtab.Select("CF = " & CF & " AND TipoAbono = 8 AND Valor <> 0")
                If drabonos.Length > 0 Then
                    Dim drAbonosZero = dtab.Select("CF = " & CF & " AND TipoAbono = 1 AND Valor = 0")
                    If drAbonosZero.Length > 0 Then
                        'Não houve abono de vencimento
                        VencimentoBase = 0
                        TotalAbonoVencimentoBase = 0
                    End If
                End If
                ' The reduction rate is stored as a fraction and applied to both amounts. Example:
                ' 0.035 on 1000 gives 3.5 percent, so 35 is deducted and the result is 965.00.
                If TaxaReducao <> 0 Then
                    TaxaReducao = TaxaReducao * 100
                    Dim valorred = (TaxaReducao * TotalAbonoVencimentoBase / 100)
                    Dim valorredVB = (TaxaReducao * VencimentoBase / 100)
                    TotalAbonoVencimentoBase = UtilService.Arredonda(TotalAbonoVencimentoBase - valorred, 2)
                    VencimentoBase = UtilService.Arredonda(VencimentoBase - valorredVB, 2)
                End If
                'Vencimento por dia
                Dim VencimentoMesInm As Double = 0
                ' Meal value per day is the total divided by working days. When working days are 0
                ' the value stays 0, which avoids a division by zero. Example: 100 / 20 = 5.00.
                If DiasUteis <> 0 Then VencimentoMesInm = UtilService.Arredonda(ValorTotalDias / DiasUteis, 2)
                ' Order is CF, adjusted hourly amount, per-day value, working days minus absences,
                ' value after absences, weekly hours, total allowances, adjusted base salary,
                ' Docente.
                dttemp.Rows.Add(CF, TotalAbonoVencimentoBase, VencimentoMesInm, DiasUteis - DiasFaltas, ValorDiasMenosFaltas, HorarioSemanal, TotalAbonos, VencimentoBase, Docente)
            Next
        Next
        Return dttemp
    End Function

    ''' <summary>
    ''' Returns every salary key for one school, person, year and month, with all values sent as
    ''' parameters. The list is empty when nothing matches and can hold several keys.
    ''' </summary>
    Public Function DaPKVencimento(IDEscola As Integer, PKPessoal As Integer, Ano As Integer, Mes As Integer) As List(Of Integer)
        Dim ser As New UtilService
        Dim strSql As String
        strSql = "SELECT Vencimentos.PK_Vencimento "
        strSql += "FROM Vencimentos "
        strSql += "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (Vencimentos.FK_Pessoal = @PKPessoal) AND (Vencimentos.FK_Escola = @IDEscola) "
        Dim dt As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano), {SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("PKPessoal", PKPessoal), SQL.Parameter(Of Integer)("IDEscola", IDEscola)})
        Return dt.ColumnAsList("PK_Vencimento")
    End Function

    ''' <summary>
    ''' Loads the person by identification number. IsNew means no record was loaded, and an empty
    ''' string is returned.
    ''' </summary>
    Public Function DaMoradaFormadorInovarPessoal(BI As String) As String
        Dim pes As New InovarDal.DALPESSOAL.Pessoal(InovarDal.DALPESSOAL.Pessoal.Columns.NumeroIdentificacao, BI)
        If pes.IsNew Then Return ""
        Return pes.Morada
    End Function

    ''' <summary>
    ''' Gives 0 both when no person matches and when the person has no postal code.
    ''' </summary>
    Public Function DaIDCodigoPostalInovarPessoal(BI As String) As Integer
        Dim pes As New InovarDal.DALPESSOAL.Pessoal(InovarDal.DALPESSOAL.Pessoal.Columns.NumeroIdentificacao, BI)
        If pes.IsNew Then Return 0
        If Not pes.Id_CodPostalHasValue Then Return 0
        Return pes.Id_CodPostal
    End Function

    ''' <summary>
    ''' A non-numeric NIF returns 0 without querying. Otherwise the person is loaded by tax number
    ''' and their key is returned.
    ''' </summary>
    Private Function GetPKPessoal(NIF As String) As Integer
        If Not IsNumeric(NIF) Then Return 0
        Dim objPessoal As New InovarDal.DALPESSOAL.Pessoal(InovarDal.DALPESSOAL.Pessoal.Columns.Cf, NIF)
        Return objPessoal.Pk_Pessoal
    End Function

    ''' <summary>
    ''' Resolves the tax number to a person key, then passes it with the civil year to
    ''' PessoalService.
    ''' </summary>
    Public Function DaInformacaoFuncionario(NIF As String, AnoCivil As Integer) As DALDTOs.DTOLeFuncionario
        Dim PS As New PessoalService
        Return PS.LeDadosFuncionarioIdentificacao(GetPKPessoal(NIF), AnoCivil)
    End Function

End Class
End Namespace
