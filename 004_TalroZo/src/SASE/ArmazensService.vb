' Reads and maintains warehouse records and their links to schools, sectors, products,
' coordinating users and an external program, using SubSonic queries on the SASE database and the
' IDENT school-group table. Most methods map warehouse rows to DTOArmazens objects, replacing a
' missing order number or school-group key with 0. The two product lookups first try stock history
' and then fall back to the sector's active warehouses. RefrescaArmazensEscola creates missing
' per-school warehouses from IDENT data. GravaCoordenadoresLeiteEscolar reconciles coordinator
' links against the current state that GetDicionarioArmazemLeiteEscolarCoordenadores reads first.
' Persistence goes through the entity Save/Delete calls, which take the logging user name where
' one is passed.
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports IdentDB = InovarDal.DALIDENT.DB
Imports EscolasAgrupamento = InovarDal.DALIDENT.EscolasAgrupamento

Namespace SASE


Public Class ArmazensService


    ''' <summary>
    ''' Picks a warehouse for a product. It first looks at the product's entry history and takes the
    ''' warehouse from the row with the latest DataRDF. If there is no history, it takes the first
    ''' active warehouse of the given sector. When neither query yields a non-zero id, the function
    ''' ends without a Return and so yields 0, the Int32 default.
    ''' </summary>
    Public Function GetFirstArmazemProduto(ByVal IDProduto As Int32, ByVal IDSetor As Int32) As Int32
        Dim IDArmazem As Int32 = Nothing

        Dim u As New GLOBAL_.UtilService

        ' Grouping by warehouse and DataRDF leaves one row per pair. Ordering descending puts the
        ' warehouse of the most recent encargo first. For example, rows (7, March) and (3,
        ' January) give 7.
        Dim dtEntrada As DataTable = _
        DB.Select( _
         New Aggregate(EntradaProdutoArmazem.Fk_ArmazemColumn, "IDArmazem", AggregateFunction.GroupBy) _
         , New Aggregate(Encargo.DataRDFColumn, "DataRDF", AggregateFunction.GroupBy)
         ) _
        .From(EntradaProdutoArmazem.Schema) _
        .InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn) _
        .InnerJoin(EncargoProduto.Pk_EncargoProdutoColumn, ProdutoEntrada.Fk_EncargoProdutoColumn) _
        .InnerJoin(Encargo.Pk_EncargoColumn, EncargoProduto.Fk_EncargoColumn) _
        .Where(EncargoProduto.Columns.Fk_Produto).IsEqualTo(IDProduto) _
        .OrderDesc(Encargo.Columns.DataRDF).ExecuteDataSet.Tables(0)
        If dtEntrada.Rows.Count <> 0 Then
            ' TryGetValue falls back to 0 when the cell cannot be read as Int32, so a 0 here means
            ' "keep looking" rather than a real warehouse id.
            IDArmazem = u.TryGetValue(Of Int32)(dtEntrada.Rows(0).Item("IDArmazem"), 0)
            If IDArmazem <> 0 Then
                Return IDArmazem
            End If
        End If

        ' Fallback: any active warehouse in the sector. There is no ordering, so the first row the
        ' database returns wins.
        Dim dtArmazem As DataTable = _
        DB.Select(Armazem.Columns.Pk_Armazem) _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_Setor).IsEqualTo(IDSetor) _
        .And(Armazem.Columns.ArmazemAtivo).IsNotEqualTo(0) _
        .ExecuteDataSet.Tables(0)
        If dtArmazem.Rows.Count <> 0 Then
            IDArmazem = u.TryGetValue(Of Int32)(dtArmazem.Rows(0).Item("Pk_Armazem"), 0)

            If IDArmazem <> 0 Then
                Return IDArmazem
            End If
        Else
            'Not Defined
        End If

    End Function

    ''' <summary>
    ''' Same two-stage lookup as GetFirstArmazemProduto, but the history comes from warehouse
    ''' movements linked to needs-relation lines for the product. The most recent CreatedOn wins.
    ''' The sector fallback and the 0 result are unchanged.
    ''' </summary>
    Public Function GetFirstArmazemProdutoRelNecessidades(ByVal IDProduto As Int32, ByVal IDSetor As Int32) As Int32
        Dim IDArmazem As Int32 = Nothing

        Dim u As New GLOBAL_.UtilService

        ' The CreatedOn aggregate has no alias, so only the IDArmazem column is read back. It
        ' exists for grouping and for the descending order on the qualified column.
        Dim dtEntrada As DataTable = _
        DB.Select( _
         New Aggregate(MovimentoEncargoProdutoArmazem.Fk_ArmazemColumn, "IDArmazem", AggregateFunction.GroupBy) _
         , New Aggregate(MovimentoEncargoProdutoArmazem.CreatedOnColumn, AggregateFunction.GroupBy)
         ) _
        .From(MovimentoEncargoProdutoArmazem.Schema) _
        .InnerJoin(RelacaoNecessidadesProduto.Pk_RelacaoNecessidadeProdutoColumn, MovimentoEncargoProdutoArmazem.Fk_RelacaoNecessidadeProdutoColumn) _
        .Where(RelacaoNecessidadesProduto.Columns.Fk_Produto).IsEqualTo(IDProduto) _
        .OrderDesc(MovimentoEncargoProdutoArmazem.CreatedOnColumn.QualifiedName).ExecuteDataSet.Tables(0)
        If dtEntrada.Rows.Count <> 0 Then
            IDArmazem = u.TryGetValue(Of Int32)(dtEntrada.Rows(0).Item("IDArmazem"), 0)
            If IDArmazem <> 0 Then
                Return IDArmazem
            End If
        End If

        Dim dtArmazem As DataTable = _
        DB.Select(Armazem.Columns.Pk_Armazem) _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_Setor).IsEqualTo(IDSetor) _
        .And(Armazem.Columns.ArmazemAtivo).IsNotEqualTo(0) _
        .ExecuteDataSet.Tables(0)
        If dtArmazem.Rows.Count <> 0 Then
            IDArmazem = u.TryGetValue(Of Int32)(dtArmazem.Rows(0).Item("Pk_Armazem"), 0)

            If IDArmazem <> 0 Then
                Return IDArmazem
            End If
        Else
            'Not Defined
        End If

    End Function


    ''' <summary>
    ''' Creates a warehouse for every active school group that none of the given warehouses already
    ''' covers. Coverage is checked both by school-group key and by name. New rows get the given
    ''' sector, are active, cannot be deleted and get order number 0. The call only inserts and
    ''' never updates or removes rows.
    ''' </summary>
    Public Sub RefrescaArmazensEscola(larmazensEscola As List(Of DTOArmazens), idsector As Integer, loguser As String)
        ' Maps each given warehouse id to its stored school-group key. The values are the school
        ' groups that must be skipped.
        Dim dcArmazemFkEsc As IDictionary(Of Integer, Integer) = GetDicionarioArmazemFKEscolaAgrupamento(larmazensEscola)

        Dim lnomesargumentosArmazens = larmazensEscola.Select(Function(x) x.Nome)

        Dim dtescolasagrupamento = IdentDB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                                                   EscolasAgrupamento.Columns.NomeEscola,
                                                   EscolasAgrupamento.Columns.Fk_Escola,
                                                   EscolasAgrupamento.Columns.CodigoEscola) _
                                                .From(EscolasAgrupamento.Schema) _
                                                .Where(EscolasAgrupamento.Columns.Activa).IsNotEqualTo(0) _
                                                .ExecuteDataSet.Tables(0)

        ' The DataTable filter excludes school groups already linked to one of the given
        ' warehouses. For example, given warehouses linked to groups 4 and 9, only the other
        ' active groups are visited.
        For Each dr As DataRow In dtescolasagrupamento.Select("Pk_EscolaAgrupamento NOT IN " & GLOBAL_.UtilService.BuildIN(dcArmazemFkEsc.Values.ToList(), ""))
            Dim nomeescola As String = DataRows.Try(dr, "NomeEscola", "")

            ' Rows without a school name are skipped. So is a school whose name matches one of the
            ' given warehouse names, even if that warehouse has no school-group link, which avoids
            ' creating a second warehouse with the same name.
            If nomeescola = "" OrElse lnomesargumentosArmazens.Contains(nomeescola) Then Continue For

            ' Id 0 builds a new entity, so Save inserts a row instead of updating one.
            Dim newArmazem As New Armazem(0)
            newArmazem.Fk_Escola = DataRows.Try(dr, "FK_Escola", 0)
            newArmazem.Fk_Setor = idsector
            newArmazem.NomeArmazem = nomeescola
            newArmazem.ArmazemAtivo = True
            newArmazem.CreatedOn = Now
            newArmazem.PodeApagar = False
            newArmazem.Fk_EscolaAgrupamento = DataRows.Try(dr, "PK_EscolaAgrupamento", 0)
            newArmazem.CodigoEscolaMISI = DataRows.Try(dr, "CodigoEscola", "")
            newArmazem.NumeroOrdem = 0

            newArmazem.Save(loguser)
        Next
    End Sub

    ''' <summary>
    ''' Looks up the stored Fk_EscolaAgrupamento for each DTO's primary key. The DTO's own
    ''' school-group field is not used. The result is keyed by warehouse id.
    ''' </summary>
    Private Function GetDicionarioArmazemFKEscolaAgrupamento(larmazensrefeitorio As List(Of DTOArmazens)) As IDictionary(Of Integer, Integer)
        Return DB.Select("DISTINCT " & Armazem.Columns.Pk_Armazem, Armazem.Columns.Fk_EscolaAgrupamento).From(Armazem.Schema) _
        .Where(Armazem.Columns.Pk_Armazem).In(larmazensrefeitorio.Select(Function(X) X.PK_Armazens).ToList()) _
        .ExecuteDataSet.Tables(0).ToDictionary(Of Integer, Integer)(Armazem.Columns.Pk_Armazem, Armazem.Columns.Fk_EscolaAgrupamento)
    End Function

    ''' <summary>
    ''' Returns every warehouse of the school, active or not, in database order. Nullable order
    ''' number and school-group key become 0 in the DTO.
    ''' </summary>
    Public Function GetArmazensEscola(ByVal IDEscola As Int32) As List(Of DTOArmazens)
        Dim Armazens As New List(Of DTOArmazens)

        Dim ArmazemCollection As ArmazemCollection = DB.Select() _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteAsCollection(Of ArmazemCollection)()

        For Each Arz As Armazem In ArmazemCollection
            Dim NewDTO As DTOArmazens
            Dim numeroOrdem As Integer = 0
            If Arz.NumeroOrdemHasValue Then
                numeroOrdem = Arz.NumeroOrdem
            End If
            NewDTO = New DTOArmazens(Arz.Pk_Armazem, Arz.Fk_Escola, _
             Arz.Fk_Setor, Arz.NomeArmazem, Arz.ArmazemAtivo, Arz.PodeApagar, Arz.IDArmazemProgramaExterno, If(Arz.Fk_EscolaAgrupamentoHasValue, Arz.Fk_EscolaAgrupamento, 0), Arz.CodigoEscolaMISI, numeroOrdem)
            Armazens.Add(NewDTO)
        Next

        Return Armazens
    End Function

    ''' <summary>
    ''' Same lookup as GetIdArmazemPorEscolaAgrupamento, but with the sector fixed to 20 in the
    ''' query. When several warehouses match, the scalar comes from the first returned row.
    ''' </summary>
    Public Function GetIdArmazemByEscolaAgrupamento(idescagrupamento As Integer) As Integer

        Return DB.Select(Armazem.Columns.Pk_Armazem) _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_EscolaAgrupamento).IsEqualTo(idescagrupamento) _
        .And(Armazem.Columns.Fk_Setor).IsEqualTo(20) _
        .ExecuteScalar(Of Integer)()

    End Function

    ''' <summary>
    ''' Builds an id-to-name map from the school's warehouses in that sector. Inactive ones are
    ''' filtered out in memory after the load. Assigning through Item overwrites rather than
    ''' throwing if an id repeated.
    ''' </summary>
    Public Function GetDicIDArmazemArmazem(ByVal IDEscola As Int32, ByVal IDSetor As Int32) As Dictionary(Of Int32, String)
        Dim ld As New Dictionary(Of Int32, String)
        For Each Arz In GetArmazensEscolaSetor(IDEscola, IDSetor).Where(Function(x) x.Ativo = True)
            ld.Item(Arz.PK_Armazens) = Arz.Nome
        Next
        Return ld
    End Function

    ''' <summary>
    ''' Sorted by NumeroOrdem ascending. Callers such as GetDicIDArmazemArmazem inherit that order,
    ''' and nulls in NumeroOrdem are turned into 0 only after sorting.
    ''' </summary>
    Public Function GetArmazensEscolaSetor(ByVal IDEscola As Int32, ByVal IDSetor As Int32) As List(Of DTOArmazens)
        Dim Armazens As New List(Of DTOArmazens)

        Dim ArmazemCollection As ArmazemCollection = DB.Select() _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_Escola).IsEqualTo(IDEscola) _
        .And(Armazem.Columns.Fk_Setor).IsEqualTo(IDSetor) _
        .OrderAsc(Armazem.Columns.NumeroOrdem) _
        .ExecuteAsCollection(Of ArmazemCollection)()

        For Each Arz As Armazem In ArmazemCollection
            Dim numeroOrdem As Integer = 0
            If Arz.NumeroOrdemHasValue Then
                numeroOrdem = Arz.NumeroOrdem
            End If
            Armazens.Add(New DTOArmazens(Arz.Pk_Armazem, Arz.Fk_Escola, _
             Arz.Fk_Setor, Arz.NomeArmazem, Arz.ArmazemAtivo, Arz.PodeApagar, Arz.IDArmazemProgramaExterno, If(Arz.Fk_EscolaAgrupamentoHasValue, Arz.Fk_EscolaAgrupamento, 0), Arz.CodigoEscolaMISI, numeroOrdem))
        Next

        Return Armazens
    End Function

    ''' <summary>
    ''' Groups by sector the active warehouses of a school whose sector has configuration for any of
    ''' the given products. An empty product list returns an empty dictionary before any SQL is
    ''' built, so the IN clause is never empty.
    ''' </summary>
    Public Function GetDcIdSetorArmazensPorListaProdutos(IdEscola As Integer, LstIdsProdutos As List(Of Integer)) As Dictionary(Of Integer, List(Of DTOArmazens))
        Dim dc As New Dictionary(Of Integer, List(Of DTOArmazens))
        If LstIdsProdutos.Count = 0 Then Return dc
        Dim query = "SELECT DISTINCT " & Armazem.Columns.Pk_Armazem & "," & Armazem.Columns.NomeArmazem & ", "
        query &= Armazem.Columns.Fk_Setor & " "
        query &= "FROM " & Tables.ProdutoConfiguracao & " INNER JOIN "
        query &= Tables.Armazem & " ON " & ProdutoConfiguracao.Fk_SectorColumn.QualifiedName & " = " & Armazem.Fk_SetorColumn.QualifiedName & " "
        ' Product ids are inlined through BuildIN, while the school id goes in as the @idEscola
        ' parameter.
        query &= "WHERE " & ProdutoConfiguracao.Fk_ProdutoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LstIdsProdutos, "") & " "
        query &= "AND " & Armazem.Fk_EscolaColumn.QualifiedName & " = @idEscola "
        query &= "AND " & Armazem.ArmazemAtivoColumn.QualifiedName & " = 1 "

        Dim dt = SQL.Q(BdItem.SASE, query, SQL.Parameter("idEscola", IdEscola))
        For Each dr As DataRow In dt.Rows
            Dim Pk_armazem As Integer = DataRows.Try(dr, Armazem.Columns.Pk_Armazem, 0)
            Dim nomearmazem As String = DataRows.Try(dr, Armazem.Columns.NomeArmazem, "")
            Dim fk_setor As Integer = DataRows.Try(dr, Armazem.Columns.Fk_Setor, 0)

            If Not dc.ContainsKey(fk_setor) Then dc.Add(fk_setor, New List(Of DTOArmazens))
            ' Only id, name and sector come from the query. The other DTO fields get fixed values:
            ' active, not deletable, 0 for the numeric keys and an empty MISI code.
            dc.Item(fk_setor).Add(New DTOArmazens(Pk_armazem, IdEscola, fk_setor, nomearmazem, True, False, 0, 0, "", 0))
        Next
        Return dc
    End Function

    ''' <summary>
    ''' A warehouse can be deleted only when it has no product entries (through
    ''' EntradaProdutoArmazem joined to ProdutoEntrada) and no product exits. Both queries run every
    ''' time, and either one returning any row blocks deletion.
    ''' </summary>
    Public Function CanDeleteArmazem(ByVal IDArmazem As Int32) As Boolean

        Dim dtECE As DataTable = DB.Select() _
        .From(Armazem.Schema) _
        .InnerJoin(EntradaProdutoArmazem.Fk_ArmazemColumn, Armazem.Pk_ArmazemColumn) _
        .InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn) _
        .Where(Armazem.Columns.Pk_Armazem).IsEqualTo(IDArmazem) _
        .ExecuteDataSet.Tables(0)

        Dim dtProdSaida = DB.Select() _
        .From(Armazem.Schema) _
        .InnerJoin(ProdutoSaida.Fk_ArmazemColumn, Armazem.Pk_ArmazemColumn) _
        .Where(Armazem.Columns.Pk_Armazem).IsEqualTo(IDArmazem) _
        .ExecuteDataSet.Tables(0)
        Return (dtProdSaida.Rows.Count = 0 AndAlso dtECE.Rows.Count = 0)
    End Function

    ''' <summary>
    ''' Saves each DTO in order through SaveArmazem and returns the list that was passed in. The
    ''' reassignment of the loop variable does not replace list items, so callers read new primary
    ''' keys from the DTOs themselves.
    ''' </summary>
    Public Function SaveArmazens(ByVal d As List(Of DTOArmazens), ByVal UtilizadorLOG As String) As List(Of DTOArmazens)
        For Each Obj In d
            Obj = SaveArmazem(Obj, UtilizadorLOG)
        Next

        Return d
    End Function


    ''' <summary>
    ''' Upsert by primary key: a PK of 0 creates a new warehouse, otherwise the existing row is
    ''' loaded and overwritten. The school-group key is not copied from the DTO. After Save, the
    ''' generated or existing key is written back into the DTO.
    ''' </summary>
    Public Function SaveArmazem(ByVal d As DTOArmazens, ByVal UtilizadorLOG As String) As DTOArmazens
        Dim e As New Armazem(d.PK_Armazens)
        e.Fk_Setor = d.PK_Setor
        e.Fk_Escola = d.PK_Escola
        e.NomeArmazem = d.Nome
        e.ArmazemAtivo = d.Ativo
        e.PodeApagar = d.PodeApagar
        e.IDArmazemProgramaExterno = d.PK_ArmazemSige
        e.CodigoEscolaMISI = d._CodigoEscolaMISI
        e.NumeroOrdem = d._NumeroOrdem
        e.Save(UtilizadorLOG)

        d.PK_Armazens = e.Pk_Armazem
        Return d
    End Function

    ''' <summary>
    ''' Hard delete by id with no usage check. CanDeleteArmazem is the method that tests for entries
    ''' and exits.
    ''' </summary>
    Public Sub DeleteArmazem(ByVal IDArmazem As Int32)
        Armazem.Delete(IDArmazem)
    End Sub

    ''' <summary>
    ''' Loads the entity by id and returns its name. For an id with no stored row this is whatever a
    ''' new entity holds.
    ''' </summary>
    Public Function DaNomeArmazem(idarmazem As Integer) As String
        Dim armaz = New Armazem(idarmazem)
        Return armaz.NomeArmazem
    End Function

    ''' <summary>
    ''' Returns, for each requested sector, the ids of its active warehouses. Repeated sector ids
    ''' are handled once, and a sector with no active warehouse maps to an empty list, so every
    ''' distinct input sector is a key.
    ''' </summary>
    Public Function DaDicionarioSectorArmazem(lidsSector As List(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
        Dim dc As New Dictionary(Of Integer, List(Of Integer))
        Dim dt = DB.Select(Armazem.Columns.Pk_Armazem, Armazem.Columns.Fk_Setor) _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_Setor).In(lidsSector).And(Armazem.Columns.ArmazemAtivo).IsNotEqualTo(0).OrderAsc(Armazem.Columns.NumeroOrdem).ExecuteDataSet.Tables(0)
        For Each idsector In lidsSector
            If dc.ContainsKey(idsector) Then Continue For

            Dim lids As New List(Of Integer)
            ' Rows are filtered in memory from the single query result. Only one database round
            ' trip is made for all sectors.
            For Each dr As DataRow In dt.Select("Fk_Setor = " & idsector)
                lids.Add(DataRows.Try(dr, "Pk_Armazem", 0))
            Next
            dc.Add(idsector, lids)
        Next

        Return dc
    End Function

    ''' <summary>
    ''' Deactivates instead of deleting, so stock history keeps its warehouse. An id that loads no
    ''' row (IsNew) is ignored rather than inserted.
    ''' </summary>
    Public Sub DesactivaArmazem(idarmazem As Integer, logusaer As String)
        Dim arm = New Armazem(idarmazem)
        If arm.IsNew Then Exit Sub
        arm.ArmazemAtivo = False
        arm.Save(logusaer)
    End Sub


    ''' <summary>
    ''' Finds the warehouse for a school group within a given sector. The scalar comes from the
    ''' first row when several match.
    ''' </summary>
    Public Function GetIdArmazemPorEscolaAgrupamento(idescolaagr As Integer, idsector As Integer) As Integer
        Return DB.Select(Armazem.Columns.Pk_Armazem) _
        .From(Armazem.Schema) _
        .Where(Armazem.Columns.Fk_EscolaAgrupamento).IsEqualTo(idescolaagr) _
        .And(Armazem.Columns.Fk_Setor).IsEqualTo(idsector) _
        .ExecuteScalar(Of Integer)()
    End Function


    ''' <summary>
    ''' Collects the school-group keys of all warehouses the user is linked to as a coordinator. The
    ''' Distinct extension reduces the result to one entry per school group.
    ''' </summary>
    Public Function GetListaEscolasUserLeiteEscolarouCoordernador(idutilizador As Integer) As List(Of Integer)
        Return DB.Select(Armazem.Columns.Fk_EscolaAgrupamento) _
            .From(Armazem.Schema) _
            .InnerJoin(ArmazemLeiteEscolarUtilizador.Fk_ArmazemColumn, Armazem.Pk_ArmazemColumn) _
            .Where(ArmazemLeiteEscolarUtilizador.Columns.Fk_Utilizador).IsEqualTo(idutilizador).ExecuteDataSet.Tables(0) _
            .Distinct(Of Integer)().ToList()
    End Function

    ''' <summary>
    ''' Reads every coordinator link and groups user ids by warehouse id.
    ''' GravaCoordenadoresLeiteEscolar uses this as the current state to diff against.
    ''' </summary>
    Public Function GetDicionarioArmazemLeiteEscolarCoordenadores() As Dictionary(Of Integer, List(Of Integer))
        Dim dc As New Dictionary(Of Integer, List(Of Integer))
        Dim dt = DB.Select(ArmazemLeiteEscolarUtilizador.Columns.Fk_Armazem, ArmazemLeiteEscolarUtilizador.Columns.Fk_Utilizador) _
        .From(ArmazemLeiteEscolarUtilizador.Schema).ExecuteDataSet.Tables(0)

        For Each dr As DataRow In dt.Rows
            Dim IdArmazem As Integer = DataRows.Try(dr, "Fk_Armazem", 0)
            Dim IdUtz As Integer = DataRows.Try(dr, "Fk_Utilizador", 0)
            If Not dc.ContainsKey(IdArmazem) Then dc.Add(IdArmazem, New List(Of Integer))
            dc.Item(IdArmazem).Add(IdUtz)
        Next
        Return dc
    End Function


    ''' <summary>
    ''' Makes each warehouse key in dc end up with exactly the listed coordinators. Missing links
    ''' are inserted and surplus ones deleted. Warehouses absent from dc are left untouched.
    ''' Example: stored {5: [1, 2]} and requested {5: [2, 3]} keeps 2, inserts 3 and deletes 1.
    ''' </summary>
    Public Sub GravaCoordenadoresLeiteEscolar(dc As Dictionary(Of Integer, List(Of Integer)), loguser As String)
        Dim eecoordenadores = GetDicionarioArmazemLeiteEscolarCoordenadores()

        Dim dcutilizadorescoordenadores As New Dictionary(Of Integer, List(Of Integer))
        For Each idArmazem In dc.Keys
            Dim lids = dc(idArmazem)
            ' An empty requested list clears every link of that warehouse in one delete by column.
            ' If nothing is stored for it, the warehouse is simply skipped.
            If lids.Count = 0 AndAlso eecoordenadores.ContainsKey(idArmazem) Then
                ArmazemLeiteEscolarUtilizador.Delete(ArmazemLeiteEscolarUtilizador.Columns.Fk_Armazem, idArmazem)
                Continue For
            End If
            ' Starts as the stored users. Each requested user already present is removed from it,
            ' so what remains at the end is exactly the set to delete.
            Dim lutEntidadeExternaRemover = If(eecoordenadores.ContainsKey(idArmazem), eecoordenadores(idArmazem), New List(Of Integer))
            For Each idutilizador In lids
                If lutEntidadeExternaRemover.Contains(idutilizador) Then
                    lutEntidadeExternaRemover.Remove(idutilizador)
                Else
                    Dim novoCoordenador As New ArmazemLeiteEscolarUtilizador(0)
                    novoCoordenador.Fk_Armazem = idArmazem
                    novoCoordenador.Fk_Utilizador = idutilizador
                    novoCoordenador.Save(loguser)
                End If
            Next
            If lutEntidadeExternaRemover.Count > 0 Then 'delete pelo Idutilizador
                ' Surplus users are mapped back to link primary keys for this warehouse, because
                ' the delete below works by primary key.
                Dim idsRemover = DB.Select(ArmazemLeiteEscolarUtilizador.Columns.Pk_ArmazemLeiteEscolarUtilizador) _
                    .From(ArmazemLeiteEscolarUtilizador.Schema) _
                    .Where(ArmazemLeiteEscolarUtilizador.Columns.Fk_Armazem).IsEqualTo(idArmazem) _
                    .And(ArmazemLeiteEscolarUtilizador.Columns.Fk_Utilizador).In(lutEntidadeExternaRemover) _
                    .ExecuteDataSet.Tables(0) _
                    .Distinct(Of Integer)()
                For Each idrestr In idsRemover
                    ArmazemLeiteEscolarUtilizador.Delete(idrestr)
                Next
            End If
        Next
    End Sub


    ''' <summary>
    ''' Finds external-program links whose warehouse name differs from its school group's name while
    ''' matching some school name in IDENT. It returns link id mapped to (warehouse id, school-group
    ''' key). Links whose school group is missing from IDENT are skipped.
    ''' </summary>
    Public Function ProcuraProblemasArmazensSIGE() As Dictionary(Of Integer, Tuple(Of Integer, Integer))
        Dim dc As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
        Dim dt As DataTable = DB.Select(LigacaoArmazemSige.Columns.Pk_LigacaoArmazemSige, LigacaoArmazemSige.Columns.NomeArmazemSige,
                                        Armazem.Columns.Pk_Armazem, Armazem.Columns.NomeArmazem, Armazem.Columns.Fk_EscolaAgrupamento) _
            .From(LigacaoArmazemSige.Schema) _
            .InnerJoin(Armazem.Pk_ArmazemColumn, LigacaoArmazemSige.Fk_Armazem_EscolaColumn) _
            .ExecuteDataSet.Tables(0)

        ' This list of school-group keys is built but not read later in the method.
        Dim lIDEscolasAgr As List(Of Integer) = dt.Select().Select(Function(x) DataRows.Try(x, "Fk_EscolaAgrupamento", 0)).Distinct.ToList

        Dim dtEscolas As DataTable = IdentDB.Select("DISTINCT " & EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola) _
        .From(EscolasAgrupamento.Schema).ExecuteDataSet.Tables(0)

        For Each dr As DataRow In dt.Rows
            Dim idliga As Integer = DataRows.Try(dr, "Pk_LigacaoArmazemSige", 0)
            Dim nomearmazemsige As String = DataRows.Try(dr, "NomeArmazemSige", "")
            Dim idarmazem As Integer = DataRows.Try(dr, "Pk_Armazem", 0)
            Dim NomeArmazem As String = DataRows.Try(dr, "NomeArmazem", "")
            Dim fk_escola As Integer = DataRows.Try(dr, "Fk_EscolaAgrupamento", 0)
            Dim lreslinhasEscol = dtEscolas.Select("Pk_EscolaAgrupamento = " & fk_escola)
            If lreslinhasEscol.Count = 0 Then Continue For
            For Each drEscola In lreslinhasEscol
                Dim NomeEscola As String = DataRows.Try(drEscola, "NomeEscola", "")
                ' Example: a link on warehouse "Escola A" whose group is named "Escola B" is
                ' reported if a school named "Escola A" exists. That points to a warehouse
                ' probably attached to the wrong school.
                If NomeEscola <> NomeArmazem Then
                    'verifica se existe algum armazem nesta escola ja ligado
                    Dim resaramzensescola = dtEscolas.Select("NomeEscola = '" & NomeArmazem.Replace("'", "''") & "'")
                    If resaramzensescola.Count > 0 Then
                        dc.Add(idliga, Tuple.Create(idarmazem, fk_escola))
                    End If
                End If
            Next
        Next

        Return dc
    End Function

    ''' <summary>
    ''' Maps each external-program link id to the warehouse name recorded on the link.
    ''' </summary>
    Public Function DaDicIdLigacaoNomeArmazensAssociadosSIGE() As Dictionary(Of Integer, String)
        Return DB.Select("DISTINCT " & LigacaoArmazemSige.Columns.Pk_LigacaoArmazemSige, LigacaoArmazemSige.Columns.NomeArmazemSige) _
            .From(LigacaoArmazemSige.Schema) _
            .ExecuteDataSet.Tables(0).ToDictionary(Of Integer, String)(LigacaoArmazemSige.Columns.Pk_LigacaoArmazemSige, LigacaoArmazemSige.Columns.NomeArmazemSige)
    End Function

    ''' <summary>
    ''' Renames an existing warehouse. Unknown ids are ignored. Save is called without a user name,
    ''' unlike the other writes in this class.
    ''' </summary>
    Public Sub CorrigeNomeArmazem(idarmazem As Integer, novonome As String)
        Dim arm = New Armazem(idarmazem)
        If arm.IsNew Then Exit Sub
        arm.NomeArmazem = novonome
        arm.Save()
    End Sub

    ''' <summary>
    ''' True only when the external-program id is set and non-zero. Null and 0 both count as not
    ''' linked.
    ''' </summary>
    Public Function CheckArmazemAssociadoProgramaExterno(ByVal IDArmazem As Integer) As Boolean
        Dim Armz As New Armazem(IDArmazem)
        If Armz.IDArmazemProgramaExternoHasValue Then
            If Armz.IDArmazemProgramaExterno = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the external-program id converted to a string, or "0" when it is null.
    ''' </summary>
    Public Function GetArmazemAssociadoProgramaExterno(ByVal IDArmazem As Integer) As String
        Dim Armz As New Armazem(IDArmazem)
        If Armz.IDArmazemProgramaExternoHasValue Then
            Return Armz.IDArmazemProgramaExterno
        Else
            Return "0"
        End If
    End Function

End Class

End Namespace
