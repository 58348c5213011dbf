Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALSASE
Imports InovarDal
Imports TalroZo.DALDTOsSASE
Imports SubSonic

Namespace SASE
    Public Class LogsService

        ''' <summary>
        ''' Writes one audit entry: a Log built with key 0, filled from the arguments, then saved
        ''' with Utilizador as the acting user.
        ''' </summary>
        Public Sub SaveLog(ByVal DescricaoLog As String, ByVal FKPKTabela As Integer, ByVal ValorInicial As String, ByVal Alteracoes As String,
                           ByVal AnoEconomico As Integer, ByVal AnoLetivo As String, ByVal Utilizador As String)

            Dim log As New Log(0)

            log.DescricaoLog = DescricaoLog
            log.Fk_TabelaRegisto = FKPKTabela
            log.ValorInicial = ValorInicial
            log.Alteracoes = Alteracoes
            log.AnoEconomcio = AnoEconomico
            log.AnoLetivo = AnoLetivo

            log.Save(Utilizador)

        End Sub

        ''' <summary>
        ''' Lists stock-update log entries for one menu and school year, newest first. Only rows
        ''' described as either the stock update or its error variant are returned.
        ''' </summary>
        Public Function GetLog_AtualizacaoStockSIGE(ByVal Menu As String, ByVal FKProduto As Integer, ByVal AnoLetivo As Integer) As List(Of DTOLog)

            Dim Lista_Logs As New List(Of DTOLog)

            Dim Query As String = "SELECT " & Log.Fk_TabelaRegistoColumn.QualifiedName & ", "
            Query += Log.ValorInicialColumn.QualifiedName & ", " & Log.AlteracoesColumn.QualifiedName & ", " & Log.CreatedOnColumn.QualifiedName & ", " & Log.CreatedByColumn.QualifiedName & " "
            Query += "FROM " & Tables.Log & " "
            ' ValorInicial is cast to VARCHAR(500) so it can be compared with the @Menu text
            ' parameter.
            Query += "WHERE ((" & Log.DescricaoLogColumn.QualifiedName & " = 'ATUALIZACAO STOCKS SIGE 3.0') OR (" & Log.DescricaoLogColumn.QualifiedName & " = 'ERROS ATUALIZACAO STOCKS SIGE 3.0')) AND (" & Log.AnoLetivoColumn.QualifiedName & " = @AnoLetivo ) AND (CAST(" & Log.ValorInicialColumn.QualifiedName & " AS VARCHAR(500)) = @Menu ) "
            ' An Integer compared with Nothing is compared with 0, so FKProduto 0 means all
            ' products. For 42 the pattern is 'IDProdutoInovar:42 %'; the trailing space keeps 420
            ' from matching. Rows whose Fk_TabelaRegisto is 42 also match.
            If Not FKProduto = Nothing Then Query += "AND ((CAST(" & Log.AlteracoesColumn.QualifiedName & " AS VARCHAR(500)) LIKE 'IDProdutoInovar:' + CAST(@FKProduto AS VARCHAR(20)) + ' %') OR (" & Log.Fk_TabelaRegistoColumn.QualifiedName & " = @FKProduto )) "
            Query += "ORDER BY " & Log.CreatedOnColumn.QualifiedName & " DESC"


            ' The integer AnoLetivo is sent as a string parameter, and @FKProduto is always
            ' supplied even when the query does not use it.
            Dim dt As DataTable = SQL.Q(BdItem.inovar, Query, SQL.Parameter(Of String)("AnoLetivo", AnoLetivo), SQL.Parameter(Of String)("Menu", Menu), SQL.Parameter(Of Integer)("FKProduto", FKProduto))
            If dt.Rows.Count = 0 Then Return Lista_Logs

            For Each dr As DataRow In dt.Rows
                ' Menu is stored in place of the row's ValorInicial, which the filter has already
                ' made equal to it. Missing or null columns fall back to 0, "" or 1900-01-01, and
                ' each DTO gets a new empty DataTable.
                Lista_Logs.Add(New DTOLog(dr.Try("FK_TabelaRegisto", 0), Menu, dr.Try("Alteracoes", ""), dr.Try("CreatedON", New Date(1900, 1, 1, 0, 0, 0)), dr.Try("CreatedBy", ""), New DataTable()))
            Next


            Return Lista_Logs

        End Function

        ''' <summary>
        ''' Turns a log's text of "##"-separated entries into a display table. Inovar product and
        ''' warehouse IDs are resolved to names from the Inovar tables, and SIGE IDs from lists
        ''' returned by the web service. UtilInovar adds four raw-ID columns, so rows added below
        ''' must match that column count.
        ''' </summary>
        Public Function GetLog_AtualizacaoStockSigeDetails(ByVal Registo As String, ByVal FKProduto As Integer, ByVal ws3 As Sige3ws36.SIGE3WebServiceSoapClient, ByVal UtilInovar As Boolean) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("Produto_Inovar", GetType(String))
            dt.Columns.Add("Produto_Sige", GetType(String))
            dt.Columns.Add("Armazem_Inovar", GetType(String))
            dt.Columns.Add("Armazem_Sige", GetType(String))
            dt.Columns.Add("Quantidade", GetType(String))
            dt.Columns.Add("Dia_Efeito", GetType(String))
            dt.Columns.Add("Observações", GetType(String))

            If UtilInovar Then
                dt.Columns.Add("IDProdutoInovar", GetType(String))
                dt.Columns.Add("IDProdutoSIGE", GetType(String))
                dt.Columns.Add("IDArmazemInovar", GetType(String))
                dt.Columns.Add("IDArmazemSIGE", GetType(String))

            End If
            dt.AcceptChanges()

            Dim Query As String = "SELECT " & Produto.Pk_ProdutoColumn.QualifiedName & ", " & Produto.NomeProdutoColumn.QualifiedName & " "
            Query += "FROM " & Tables.Produto & " "
            ' With FKProduto 0 every product is loaded. Otherwise only one is, and entries for any
            ' other Inovar product are skipped later.
            If Not FKProduto = Nothing Then Query += "WHERE (" & Produto.Pk_ProdutoColumn.QualifiedName & " = @FKProduto ) "

            Dim dt_Produtos As DataTable = SQL.Q(BdItem.inovar, Query, SQL.Parameter(Of Integer)("FKProduto", FKProduto))

            ' Both SIGE lists are fetched in full on every call.
            Dim Lista_PrdSIGE As Sige3ws36.WSProduto() = ws3.GetAllProduto()
            Dim Lista_ArmzSIGE As Sige3ws36.WSArmazem() = ws3.GetAllArmazem()

            Dim Dict_prd As New Dictionary(Of Integer, String)
            Dim Dict_prdSIGE As New Dictionary(Of Integer, String)

            Query = "SELECT " & Armazem.Pk_ArmazemColumn.QualifiedName & ", " & Armazem.NomeArmazemColumn.QualifiedName & " "
            Query += "FROM " & Tables.Armazem & " "

            Dim dt_armz As DataTable = SQL.Q(BdItem.inovar, Query)

            Dim Registos As String() = Split(Registo, "##")

            Dim Var_prdInovar As Integer
            Dim Var_prdSIGE As Integer
            Dim Var_armzInovar As Integer
            Dim Var_armzeSIGE As Integer

            For Each reg As String In Registos
                If reg = "" Then Continue For
                ' Error entries carry their whole text in Observações. The other columns stay
                ' blank, with 0 in Quantidade and in the ID columns.
                If reg.StartsWith("Erro ao atualizar") Then
                    If UtilInovar Then
                        dt.Rows.Add("", "", "", "", 0, "", reg, 0, 0, 0, 0)
                    Else
                        dt.Rows.Add("", "", "", "", 0, "", reg)

                    End If
                    Continue For
                End If

                ' Tokens are read by position, e.g. "IDProdutoInovar:5 IDProdutoSIGE:9
                ' IDArmazemInovar:2 IDArmazemSIGE:3 Quantidade:1.5 Dia:..." gives 5, 9, 2, 3 and
                ' 1.5. Fewer than five tokens or a non-numeric value throws, ending the whole
                ' call.
                Dim tokens As String() = Split(reg, " ")

                Var_prdInovar = CInt(Replace(tokens(0), "IDProdutoInovar:", ""))
                Var_prdSIGE = CInt(Replace(tokens(1), "IDProdutoSIGE:", ""))

                'Cód armazem inovar ou mais tarde nome
                Dim Var_Armz As String = ""
                Dim Var_ArmzSIGE As String = ""


                Var_armzInovar = CInt(Replace(tokens(2), "IDArmazemInovar:", ""))
                Var_armzeSIGE = CInt(Replace(tokens(3), "IDArmazemSIGE:", ""))

                ' CDbl parses using the current culture's decimal separator.
                Dim Var_Quant As Double = CDbl(Replace(tokens(4), "Quantidade:", ""))
                Dim Var_obs As String = ""
                Dim Var_diaEfeito As String = ""

                ' The day comes from the sixth token when present, or stays "".
                If Not UBound(tokens) < 5 Then Var_diaEfeito = Replace(tokens(5), "Dia:", "")

                ' When the eighth token starts with "OBS:", the rest of the entry from there is
                ' rejoined with spaces. Only the first "OBS:" is removed, so a note such as
                ' "OBS:partido em dois" keeps its spaces.
                If UBound(tokens) >= 7 AndAlso tokens(7).StartsWith("OBS:") Then Var_obs = Replace(String.Join(" ", tokens, 7, tokens.Length - 7), "OBS:", "", 1, 1)
                ' Otherwise the note is taken from the ninth token on, which requires at least
                ' nine tokens.
                If Not UBound(tokens) < 8 AndAlso Not tokens(7).StartsWith("OBS:") Then Var_obs = Replace(String.Join(" ", tokens, 8, tokens.Length - 8), "OBS:", "", 1, 1)

                ' Names are cached per ID. An Inovar product missing from dt_Produtos causes the
                ' entry to be dropped entirely, not shown with a blank name.
                If Not Dict_prd.ContainsKey(Var_prdInovar) Then
                    Dim Vprd As DataRow() = dt_Produtos.Select("PK_Produto = " & Var_prdInovar & "")
                    If Vprd Is Nothing OrElse Vprd.Count = 0 Then
                        Continue For
                    Else
                        Dim Nome_prd As String = Vprd(0).Try("NomeProduto", "")
                        Dict_prd.Add(Var_prdInovar, Nome_prd)

                    End If
                End If

                ' An unknown SIGE product is cached as "--" so it is looked up only once.
                If Not Dict_prdSIGE.ContainsKey(Var_prdSIGE) Then
                    Dim Vprd As Sige3ws36.WSProduto = Lista_PrdSIGE.FirstOrDefault(Function(x) x.ID = Var_prdSIGE)

                    If Vprd Is Nothing Then
                        Dict_prdSIGE.Add(Var_prdSIGE, "--")
                    Else
                        Dict_prdSIGE.Add(Var_prdSIGE, Vprd.Nome)
                    End If

                End If


                ' An unknown Inovar warehouse leaves an empty name, while an unknown SIGE
                ' warehouse shows "--".
                Dim vrowEnt As DataRow() = dt_armz.Select("PK_Armazem = " & Var_armzInovar & "")

                If Not vrowEnt Is Nothing AndAlso vrowEnt.Count > 0 Then
                    Var_Armz = vrowEnt(0).Try("NomeArmazem", "")
                End If

                Dim VArmzSIGE As Sige3ws36.WSArmazem = Lista_ArmzSIGE.FirstOrDefault(Function(x) x.ID = Var_armzeSIGE)

                If Not VArmzSIGE Is Nothing Then
                    Var_ArmzSIGE = VArmzSIGE.Nome
                Else
                    Var_ArmzSIGE = "--"
                End If

                If UtilInovar Then
                    ' Var_Quant goes into a String column, so the DataTable stores it converted to
                    ' text.
                    dt.Rows.Add(Dict_prd(Var_prdInovar), Dict_prdSIGE(Var_prdSIGE), Var_Armz, Var_ArmzSIGE, Var_Quant, Var_diaEfeito, Var_obs, Var_prdInovar, Var_prdSIGE, Var_armzInovar, Var_armzeSIGE)
                Else
                    dt.Rows.Add(Dict_prd(Var_prdInovar), Dict_prdSIGE(Var_prdSIGE), Var_Armz, Var_ArmzSIGE, Var_Quant, Var_diaEfeito, Var_obs)

                End If


            Next

            Return dt

        End Function


    End Class
End Namespace
