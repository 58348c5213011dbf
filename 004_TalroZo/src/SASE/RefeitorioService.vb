' Reads and writes the canteen setup through SubSonic queries on DALSASE: dish types, meal types,
' menu types with their dish-type links, canteen types, and the dishes of a day with the products
' each dish uses. The save methods upsert each DTO by building the entity from its primary key and
' calling Save with the user name. The list saves then delete the child rows of the parent whose
' keys were not just saved, using a key list seeded with 0. The CheckPodeApagar methods report
' whether a delete is allowed by looking for referencing rows. GetPratosRefeicao calls
' GetProdutosUsadosPrato once per dish, and both resolve product names from a product list the
' caller supplies.
Imports InovarDal
Imports SubSonic
Imports System.Web
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOsSASE
Imports InovarDal.DALSASE

Namespace SASE
    Partial Public Class RefeitorioService

#Region "TipoPrato"

        ''' <summary>
        ''' Lists every dish type in the table, with no school filter, sorted by the Tipo column.
        ''' </summary>
        Public Function GetListaTipoPratos() As List(Of DTOTipoPrato)

            Dim TipoPratos As New List(Of DTOTipoPrato)

            Dim c As TipoPratoCollection = DALSASE.DB.Select().From(TipoPrato.Schema).OrderAsc(TipoPrato.Columns.Tipo).ExecuteAsCollection(Of TipoPratoCollection)()

            For Each p As TipoPrato In c
                TipoPratos.Add(New DTOTipoPrato(p.Pk_TipoPrato, p.Tipo, p.NomeTipoPrato))
            Next
            Return TipoPratos
        End Function

#End Region

#Region "TipoRefeicao"

        ''' <summary>
        ''' Saves each meal type through the single-item overload and discards the returned keys;
        ''' meal types missing from the list are left in the database.
        ''' </summary>
        Public Sub SaveTipoRefeicao(ByVal IDEscola As Integer, ByVal LDTO As List(Of DTOTipoRefeicao), ByVal UtilizadorLOG As String)

            For Each r As DTOTipoRefeicao In LDTO
                SaveTipoRefeicao(IDEscola, r, UtilizadorLOG)
            Next

        End Sub


        ''' <summary>
        ''' Constructing TipoRefeicao from the DTO key loads the matching row, or gives a new record
        ''' when none matches (for example key 0), so Save either updates or inserts; after Save the
        ''' key property holds the stored row's key.
        ''' </summary>
        Public Function SaveTipoRefeicao(ByVal IDEscola As Integer, ByVal r As DTOTipoRefeicao, ByVal UtilizadorLOG As String) As Integer

            Dim t As New TipoRefeicao(r.PK_TipoRefeicao)
            t.Fk_Escola = IDEscola
            t.NomeTipoRefeicao = r.Nome_TipoRefeicao
            t.RefeicaoActiva = r.Refeicao_Activa
            t.Fk_ProgramaExterno = r.FK_ProgramaExterno
            t.Save(UtilizadorLOG)

            Return t.Pk_TipoRefeicao

        End Function

        ''' <summary>
        ''' The column/value constructor loads a day-meal row whose Fk_TipoRefeicao equals IDTipo;
        ''' IsNew is true only when no such row exists, which is the case where deleting is allowed.
        ''' </summary>
        Public Function CheckPodeApagarTipoRefeicao(ByVal IDTipo As Integer) As Boolean

            Dim rp As New DALSASE.RefeicaoDium(DALSASE.RefeicaoDium.Columns.Fk_TipoRefeicao, IDTipo)

            Return rp.IsNew

        End Function

        ''' <summary>
        ''' A dish counts as in use when a RefeicaoPrato row attached to a day (Fk_RefeicaoDia not
        ''' null) has the same dish type, the same menu/dish-type link and exactly the same
        ''' description; deleting is allowed only when there are no such rows.
        ''' </summary>
        Public Function CheckPodeApagarPrato(ByVal dto As DTORefeitorioPrato) As Boolean

            Dim dt As DataTable = DALSASE.DB.Select(RefeicaoPrato.Columns.Pk_RefeicaoPrato).
                From(RefeicaoPrato.Schema).
                Where(RefeicaoPrato.Columns.Fk_TipoPrato).IsEqualTo(dto.FK_TipoPrato).
                And(RefeicaoPrato.Columns.Fk_TipoEmentaTipoPrato).IsEqualTo(dto.FK_TipoEmentaTipoPrato).
                And(RefeicaoPrato.Columns.DescricaoPrato).IsEqualTo(dto.Descricao_Prato).
                And(RefeicaoPrato.Columns.Fk_RefeicaoDia).IsNotNull.
                ExecuteDataSet().Tables(0)

            Return dt.Rows.Count = 0

        End Function


        ''' <summary>
        ''' Deletes by key with no reference check; CheckPodeApagarTipoRefeicao is the separate
        ''' check and is not called here.
        ''' </summary>
        Public Sub DeleteTipoRefeicao(ByVal IDTipo As Integer)

            TipoRefeicao.Delete(IDTipo)

        End Sub

        Public Function GetListaTiposRefeicao(ByVal IDEscola As Integer, ByVal SoAtivas As Boolean) As List(Of DTOTipoRefeicao)

            Dim tps As New List(Of DTOTipoRefeicao)

            Dim U As New UtilService

            Dim c As TipoRefeicaoCollection = DALSASE.DB.Select().From(TipoRefeicao.Schema).
                Where(TipoRefeicao.Columns.Fk_Escola).IsEqualTo(IDEscola).
                OrderAsc(TipoRefeicao.Columns.NomeTipoRefeicao).ExecuteAsCollection(Of TipoRefeicaoCollection)()

            For Each p As TipoRefeicao In c

                ' A null external-program key becomes an empty string in the DTO.
                Dim Fk_ProgramaExterno As String = U.TryGetValue(Of String)(p.Fk_ProgramaExterno, "")

                ' A meal type is left out only when it has a stored active flag, SoAtivas is True
                ' and the flag is False; one with no stored flag is always returned, and with
                ' SoAtivas False every row is returned.
                If p.RefeicaoActivaHasValue AndAlso SoAtivas And Not p.RefeicaoActiva Then
                Else
                    tps.Add(New DTOTipoRefeicao(p.Pk_TipoRefeicao, p.NomeTipoRefeicao, p.RefeicaoActiva, Fk_ProgramaExterno))
                End If
            Next

            Return tps

        End Function

#End Region

#Region "TipoEmenta"

        ''' <summary>
        ''' For each menu type this saves the header, upserts its dish-type links and then removes
        ''' that menu's links that were not just saved. The key returned is that of the last menu
        ''' saved, or 0 for an empty list.
        ''' </summary>
        Public Function SaveTipoEmenta(ByVal IDEscola As Integer, ByVal LDTO As List(Of DTOTipoEmenta), ByVal UtilizadorLOG As String) As Integer

            Dim tId As Integer = 0

            For Each R As DTOTipoEmenta In LDTO
                tId = SaveTipoEmenta(IDEscola, R, UtilizadorLOG)

                Dim l As New List(Of Integer)
                ' Seeding with 0 keeps the NotIn list from ever being empty. Example: saved links
                ' 5 and 7 give {0, 5, 7}, so a stored link 9 of the same menu is deleted; with no
                ' Tipo_Pratos every link of the menu is deleted.
                l.Add(0)
                For Each tp As DTOTipoEmentaTipoPrato In R.Tipo_Pratos
                    ' The link is built from its DTO key, so a key with no row becomes an insert,
                    ' and it is then re-pointed at the menu key tId.
                    Dim ETP As New TipoEmentaTipoPrato(tp.PK_TipoEmentaTipoPrato)
                    ETP.Fk_TipoEmenta = tId
                    ETP.Fk_TipoPrato = tp.FK_TipoPrato
                    ETP.Save(UtilizadorLOG)
                    l.Add(ETP.Pk_TipoEmentaTipoPrato)
                Next

                Dim a As DataSet = DALSASE.DB.Select(TipoEmentaTipoPrato.Columns.Pk_TipoEmentaTipoPrato).
                   From(TipoEmentaTipoPrato.Schema).
                   Where(TipoEmentaTipoPrato.Columns.Fk_TipoEmenta).IsEqualTo(tId).
                   And(TipoEmentaTipoPrato.Columns.Pk_TipoEmentaTipoPrato).NotIn(l).
                   ExecuteDataSet()

                For Each rr As DataRow In a.Tables(0).Rows
                    TipoEmentaTipoPrato.Delete(CInt(rr("Pk_TipoEmentaTipoPrato")))
                Next
            Next

            Return tId

        End Function

        ''' <summary>
        ''' Same upsert pattern as SaveTipoRefeicao: the entity is loaded or created from the DTO
        ''' key, filled with the school and flags, saved, and its key returned.
        ''' </summary>
        Public Function SaveTipoEmenta(ByVal IDEscola As Integer, ByVal R As DTOTipoEmenta, ByVal UtilizadorLOG As String) As Integer

            Dim t As New TipoEmentum(R.PK_TipoEmenta)
            t.Fk_Escola = IDEscola
            t.NomeTipoEmenta = R.Nome_Ementa
            t.EmentaActiva = R.Ementa_Activa
            t.Fk_ProgramaExterno = R.FK_ProgramaExterno
            t.Save(UtilizadorLOG)

            Return t.Pk_TipoEmenta

        End Function

        ''' <summary>
        ''' Deleting is allowed only when no day-meal row references this menu type.
        ''' </summary>
        Public Function CheckPodeApagarTipoEmenta(ByVal IDTipoEmenta As Integer) As Boolean

            Dim rp As New DALSASE.RefeicaoDium(DALSASE.RefeicaoDium.Columns.Fk_TipoEmenta, IDTipoEmenta)

            Return rp.IsNew

        End Function

        Public Sub DeleteTipoEmenta(ByVal IDTipoEmenta As Integer)

            ' The menu's dish-type links are deleted before the menu row itself, so no link is
            ' left pointing at a removed menu.
            TipoEmentaTipoPrato.Delete(TipoEmentaTipoPrato.Columns.Fk_TipoEmenta, IDTipoEmenta)

            TipoEmentum.Delete(IDTipoEmenta)

        End Sub

        ''' <summary>
        ''' Because of the inner joins, a menu type with no dish-type link produces no rows and is
        ''' never returned. Each result row is one menu/dish-type pair, and the rows are regrouped
        ''' per menu key below.
        ''' </summary>
        Public Function GetListaTipoEmentas(ByVal IDEscola As Integer, ByVal SoEmentasActivas As Boolean) As List(Of DTOTipoEmenta)

            Dim tiposEmenta As New List(Of DTOTipoEmenta)

            Dim U As New UtilService

            Dim a As DataSet = DALSASE.DB.Select(TipoEmentum.Columns.Pk_TipoEmenta, TipoEmentum.Columns.NomeTipoEmenta, TipoEmentum.Columns.EmentaActiva,
                                          TipoEmentaTipoPrato.Columns.Pk_TipoEmentaTipoPrato,
                                          TipoPrato.Columns.Pk_TipoPrato, TipoPrato.Columns.NomeTipoPrato, TipoPrato.Columns.Tipo,
                                          TipoEmentum.Columns.EmentaActiva, TipoEmentum.Columns.Fk_ProgramaExterno).
                    From(TipoEmentum.Schema).
                    InnerJoin(TipoEmentaTipoPrato.Fk_TipoEmentaColumn, TipoEmentum.Pk_TipoEmentaColumn).
                    InnerJoin(TipoPrato.Pk_TipoPratoColumn, TipoEmentaTipoPrato.Fk_TipoPratoColumn).
                    Where(TipoEmentum.Columns.Fk_Escola).IsEqualTo(IDEscola).
                    OrderAsc(TipoEmentum.Columns.NomeTipoEmenta).ExecuteDataSet()

            ' l holds the menu keys found in the result, which drive the per-menu grouping.
            Dim l As List(Of Integer) = MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Integer)(a.Tables(0), "Pk_TipoEmenta")

            For e As Integer = 0 To l.Count - 1

                Dim NomeEmenta As String = ""
                Dim EmentaActiva As Boolean = False
                Dim Fk_ProgramaExterno As String = ""

                Dim tps As New List(Of DTOTipoEmentaTipoPrato)
                ' Every row of the group comes from the same menu row, so the name, active flag
                ' and external key are the same on each row; the dish-type DTOs are taken one per
                ' row.
                For Each row As DataRow In a.Tables(0).Select("PK_TipoEmenta = " & l.Item(e) & "")
                    NomeEmenta = row("NomeTipoEmenta")
                    EmentaActiva = row("EmentaActiva")
                    Fk_ProgramaExterno = U.TryGetValue(Of String)(row("FK_ProgramaExterno"), "")
                    tps.Add(New DTOTipoEmentaTipoPrato(row("PK_TipoEmentaTipoPrato"), row("PK_TipoPrato"), row("Tipo"), row("NomeTipoPrato")))
                Next

                ' Inactive menus are dropped only when SoEmentasActivas is True, after their rows
                ' have been read.
                If SoEmentasActivas And Not EmentaActiva Then
                    Continue For

                Else
                    tiposEmenta.Add(New DTOTipoEmenta(l.Item(e), NomeEmenta, EmentaActiva, Fk_ProgramaExterno, tps))
                End If
            Next

            Return tiposEmenta


        End Function

#End Region

#Region "Cantina"

        ''' <summary>
        ''' Maps each canteen type key to its description, inserted in the order of the Tipo column.
        ''' </summary>
        Public Function GetTiposCantina() As Dictionary(Of Integer, String)

            Dim Lista As New Dictionary(Of Integer, String)

            Dim a As DataSet = DALSASE.DB.Select().From(TipoCantina.Schema).OrderAsc(TipoCantina.Columns.Tipo).ExecuteDataSet()

            For Each row As DataRow In a.Tables(0).Rows
                Lista.Add(row("PK_TipoCantina"), row("Descricao"))
            Next

            Return Lista

        End Function

        ''' <summary>
        ''' Reads the canteen type description of the meal record for the school grouping, year and
        ''' month. Only the first matching row is used, and an empty string is returned when there
        ''' is no row or the description is null.
        ''' </summary>
        Public Function GetTipoCantinaEscola(ByVal IDEscolaAgrup As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As String
            Dim a As DataSet = DALSASE.DB.Select(TipoCantina.Columns.Descricao).
                From(Refeicao.Schema).
                InnerJoin(TipoCantina.Pk_TipoCantinaColumn, Refeicao.Fk_TipoCantinaColumn).
                Where(Refeicao.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrup).
                And(Refeicao.Columns.AnoCivil).IsEqualTo(Ano).
                And(Refeicao.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet()

            If a.Tables(0).Rows.Count <> 0 Then
                If Not a.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                    Return a.Tables(0).Rows(0).Item(0)
                End If
            End If
            Return ""

        End Function

#End Region

#Region "Pratos"

        ''' <summary>
        ''' Builds one DTO per product row of the dish. The product name is looked up in DTOP
        ''' through the configuration's Fk_Produto; a null Fk_Produto is treated as 0, and when no
        ''' product matches the name stays empty.
        ''' </summary>
        Private Function GetProdutosUsadosPrato(ByVal IDRefeitorioPrato As Integer, DTOP As List(Of DTOProdutoBase)) As List(Of DTORefeitorioPratoProdutos)

            Dim PratosProduto As New List(Of DTORefeitorioPratoProdutos)

            Dim a As DataSet = DALSASE.DB.Select(RefeicaoPratosProduto.Columns.Pk_RefeicaoPratoProduto, RefeicaoPratosProduto.Columns.Fk_ProdutoConfiguracao,
                                           RefeicaoPratosProduto.Columns.QuantidadeUsada, RefeicaoPratosProduto.Columns.PrecoUnitario, RefeicaoPratosProduto.Columns.PrecoTotal,
                                           ProdutoConfiguracao.Columns.Fk_Produto).
                From(RefeicaoPratosProduto.Schema).
                InnerJoin(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, RefeicaoPratosProduto.Fk_ProdutoConfiguracaoColumn).
                Where(RefeicaoPratosProduto.Columns.Fk_RefeicaoPrato).IsEqualTo(IDRefeitorioPrato).ExecuteDataSet()

            For Each row As DataRow In a.Tables(0).Rows

                Dim IDProduto As Integer = 0

                Dim IDProdutoConfiguracao As String = ""

                If Not row.Item("FK_Produto") Is DBNull.Value Then
                    IDProduto = row("FK_Produto")
                End If

                Dim p As DTOProdutoBase = DTOP.Find(Function(s) s.PK_Produto = IDProduto)

                If Not p Is Nothing Then
                    IDProdutoConfiguracao = p.Nome_Produto
                End If

                ' QuantidadeUsada is passed to both quantity arguments of the DTO.
                PratosProduto.Add(New DTORefeitorioPratoProdutos(row("Pk_RefeicaoPratoProduto"), row("Fk_ProdutoConfiguracao"), IDProdutoConfiguracao, row("QuantidadeUsada"), row("QuantidadeUsada"), row("PrecoUnitario"), (row("PrecoTotal"))))

            Next

            Return PratosProduto

        End Function

        Private Sub DeleteProdutoUsadoPrato(ByVal IDRefeitorioPratoProduto As Integer)
            RefeicaoPratosProduto.Delete(IDRefeitorioPratoProduto)
        End Sub

        Public Sub DeletePrato(tag As DTORefeitorioPrato)
            RefeicaoPrato.Delete(tag.PK_RefeitorioPrato)
        End Sub

        ''' <summary>
        ''' Brings the dish's product rows in line with LDTO. Each entry is saved together with its
        ''' stock withdrawal (ProdutoSaida), and the dish's rows left out of LDTO are then deleted
        ''' along with their withdrawals. AnoEconomico is the calendar year of dia.
        ''' </summary>
        Public Sub SaveProdutosUsadosPrato(ByVal IDRefeitorioPrato As Integer, ByVal LDTO As List(Of DTORefeitorioPratoProdutos), ByVal idescolaagrupamento As Integer, dia As DateTime, ByVal UtilizadorLOG As String)

            Dim lista As New List(Of Integer)
            Dim anoEconomico As Integer = dia.Year

            ' A 0 seed keeps the NotIn list non-empty; when LDTO is empty, every product row of
            ' the dish is deleted.
            lista.Add(0)

            Dim PS As ProdutoService = New ProdutoService
            ' Stock levels are fetched in one call for the distinct product configurations in
            ' LDTO; a configuration missing from the result is recorded with stock 0.
            Dim dicStocks = PS.GetDicStocksProdutosPorLista(LDTO.Select(Function(x) x.FK_ProdutoConfiguracao).Distinct.ToList)

            ' The withdrawal store is the canteen-type store of the school grouping; it is used
            ' only when a new withdrawal is created.
            Dim idArmazem As Integer = PS.GetIDArmazemPorEscolaAgrupamento(idescolaagrupamento, EnumTipoArmazem.ArmazemCantina)

            ' insert and update
            For Each DTO As DTORefeitorioPratoProdutos In LDTO
                Dim PP As New RefeicaoPratosProduto(DTO.PK_RefeitorioPratoProduto)
                PP.Fk_RefeicaoPrato = IDRefeitorioPrato
                PP.Fk_ProdutoConfiguracao = DTO.FK_ProdutoConfiguracao
                PP.QuantidadeUsada = DTO.Quantidade_Usada
                PP.PrecoUnitario = DTO.Preco_Unitario
                PP.PrecoTotal = DTO.Preco_Final

                ' Loads the withdrawal already linked to this product row, if any; a new product
                ' row has no link yet.
                Dim PS2 As New ProdutoSaida(PP.Fk_ProdutoSaida)

                ' A zero key means no stock withdrawal is linked yet, so a new one is built with
                ' its date, store, product and exit type. An existing withdrawal only gets its
                ' product, stock snapshot, quantity and value rewritten.
                If PS2.Pk_ProdutoSaida = 0 Then
                    PS2.AnoEconomico = anoEconomico
                    PS2.Fk_ProdutoConfiguracao = DTO.FK_ProdutoConfiguracao
                    PS2.DataSaida = dia.Date
                    PS2.Fk_Armazem = idArmazem
                    PS2.Fk_Fornecedor = 0
                    PS2.Fk_MovimentoProgramaExterno = 0
                    PS2.Fk_TipoSaida = EnumTipoSaida.EncomendaRefeitorio
                    PS2.QuantidadeSaida = DTO.Quantidade_Usada
                    PS2.StockAtual = If(dicStocks.ContainsKey(DTO.FK_ProdutoConfiguracao), dicStocks(DTO.FK_ProdutoConfiguracao), 0)
                    PS2.ValorTotalSaida = DTO.Preco_Final
                Else
                    PS2.Fk_ProdutoConfiguracao = DTO.FK_ProdutoConfiguracao
                    PS2.StockAtual = If(dicStocks.ContainsKey(DTO.FK_ProdutoConfiguracao), dicStocks(DTO.FK_ProdutoConfiguracao), 0)
                    PS2.QuantidadeSaida = DTO.Quantidade_Usada
                    PS2.ValorTotalSaida = DTO.Preco_Final
                End If

                ' The withdrawal is saved before the product row so that its key exists and can be
                ' stored in Fk_ProdutoSaida of the product row.
                PS2.Save(UtilizadorLOG)

                PP.Fk_ProdutoSaida = PS2.Pk_ProdutoSaida

                PP.Save(UtilizadorLOG)

                lista.Add(PP.Pk_RefeicaoPratoProduto)
            Next

            'delete
            Dim dt As DataTable = (DALSASE.DB.Select(RefeicaoPratosProduto.Columns.Pk_RefeicaoPratoProduto, RefeicaoPratosProduto.Columns.Fk_ProdutoSaida).
                From(RefeicaoPratosProduto.Schema).
                Where(RefeicaoPratosProduto.Columns.Fk_RefeicaoPrato).IsEqualTo(IDRefeitorioPrato).
                And(RefeicaoPratosProduto.Columns.Pk_RefeicaoPratoProduto).NotIn(lista).ExecuteDataSet()).Tables(0)

            ' Each removed product row takes its linked withdrawal with it, found through the
            ' Fk_ProdutoSaida value read in the query above.
            For Each row As DataRow In dt.Rows
                RefeicaoPratosProduto.Delete(CInt(row("Pk_RefeicaoPratoProduto")))
                ProdutoSaida.Delete(CInt(row("Fk_ProdutoSaida")))
            Next

        End Sub

        ''' <summary>
        ''' Returns the day's dishes sorted by dish type key, joined to their dish type's code and
        ''' name; each dish then runs its own product query.
        ''' </summary>
        Private Function GetPratosRefeicao(ByVal IDRefeitorioDia As Integer, DTOP As List(Of DTOProdutoBase)) As List(Of DTORefeitorioPrato)

            Dim Pratos As New List(Of DTORefeitorioPrato)

            Dim a As DataSet = DALSASE.DB.Select(RefeicaoPrato.Columns.Pk_RefeicaoPrato, RefeicaoPrato.Columns.Fk_TipoEmentaTipoPrato, RefeicaoPrato.Columns.Fk_TipoPrato, RefeicaoPrato.Columns.DescricaoPrato, RefeicaoPrato.Columns.CustoTotal,
                                          TipoPrato.Columns.Tipo, TipoPrato.Columns.NomeTipoPrato).
                From(RefeicaoPrato.Schema).
                InnerJoin(TipoPrato.Pk_TipoPratoColumn, RefeicaoPrato.Fk_TipoPratoColumn).
                Where(RefeicaoPrato.Columns.Fk_RefeicaoDia).IsEqualTo(IDRefeitorioDia).
                OrderAsc(RefeicaoPrato.Columns.Fk_TipoPrato).
                ExecuteDataSet()

            For Each row As DataRow In a.Tables(0).Rows

                Dim ProdutosUsados As List(Of DTORefeitorioPratoProdutos) = GetProdutosUsadosPrato(row("Pk_RefeicaoPrato"), DTOP)

                Pratos.Add(New DTORefeitorioPrato(row("Pk_RefeicaoPrato"), row("Fk_TipoEmentaTipoPrato"), row("Fk_TipoPrato"), row("Tipo"), row("NomeTipoPrato"), row("DescricaoPrato"), row("CustoTotal"), ProdutosUsados))

            Next

            Return Pratos

        End Function

        ''' <summary>
        ''' Finds the dish of a day for a given menu/dish-type link and dish type. It returns 0 when
        ''' nothing matches, and otherwise the first row's key, with 0 as the fallback when that
        ''' value cannot be read.
        ''' </summary>
        Public Function GetPKPratoRefeicao(ByVal IDRefeitorioDia As Integer, ByVal FkTipoEmentaTipoPrato As Integer, ByVal FkTipoPrato As Integer) As Integer

            Dim a As DataSet = DALSASE.DB.Select(RefeicaoPrato.Columns.Pk_RefeicaoPrato).
                From(RefeicaoPrato.Schema).
                Where(RefeicaoPrato.Columns.Fk_RefeicaoDia).IsEqualTo(IDRefeitorioDia).
                And(RefeicaoPrato.Columns.Fk_TipoEmentaTipoPrato).IsEqualTo(FkTipoEmentaTipoPrato).
                And(RefeicaoPrato.Columns.Fk_TipoPrato).IsEqualTo(FkTipoPrato).
                ExecuteDataSet()

            If a.Tables(0).Rows.Count = 0 Then Return 0
            Return MilaLia.Core.Extensions.Data.DataRows.Try(a.Tables(0).Rows(0), "PK_RefeicaoPrato", 0)

        End Function

#End Region

    End Class
End Namespace
