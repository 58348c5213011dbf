Imports InovarDal
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    ''' <summary>
    ''' The stock entries (S_ProdutoEntrada) of the charges' products and how they were split by warehouse
    ''' (S_EntradaProdutoArmazem).
    ''' </summary>
    Public Class EntradasProdutoArmazensService

        ''' <summary>
        ''' The entry of one charge product with its warehouse lines. A product not yet entered gets a blank entry
        ''' (key 0) with one line of quantity 0 for each active warehouse of the school that serves the given
        ''' sector (all its active warehouses when the sector is 0), ready to be filled in.
        ''' </summary>
        Public Function GetEntradasProdutoArmazem(ByVal IDEscola As Integer, ByVal IDEncargoProduto As Integer, ByVal IDSetor As Integer) As DTOEntradaProdutoEntradaArmazem
            Dim ep As New DALSASE.EncargoProduto(IDEncargoProduto)
            Dim produto As New DALSASE.Produto(ep.Fk_Produto)
            Dim enc As New DALSASE.Encargo(ep.Fk_Encargo)
            ' A missing charge or a charge without an RDF date gives DateTime.MinValue. This date
            ' is the entry date of a blank entry, and the fallback for a stored entry whose
            ' DataEntrada is null.
            Dim dataRDF As DateTime = If(enc.IsNew OrElse Not enc.DataRDFHasValue, DateTime.MinValue, enc.DataRDF)

            ' Loads every warehouse of the school, active or not, so that the lines of a stored
            ' entry still get their names.
            Dim armazens As DataTable = DALSASE.DB.Select(DALSASE.Armazem.Columns.Pk_Armazem, DALSASE.Armazem.Columns.NomeArmazem, DALSASE.Armazem.Columns.Fk_Setor).
                From(DALSASE.Armazem.Schema).Where(DALSASE.Armazem.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet.Tables(0)
            Dim nomeArmazem As New Dictionary(Of Integer, String)
            For Each a As DataRow In armazens.Rows
                ' A repeated key overwrites the earlier name. A row without a key is stored under
                ' 0.
                nomeArmazem(a.Try(DALSASE.Armazem.Columns.Pk_Armazem, 0)) = a.Try(DALSASE.Armazem.Columns.NomeArmazem, "")
            Next

            ' The entries are sorted by key and only the first is used, so when a product has
            ' several entries, the one with the lowest key wins.
            Dim entradas As DataTable = DALSASE.DB.Select().From(DALSASE.ProdutoEntrada.Schema).
                Where(DALSASE.ProdutoEntrada.Columns.Fk_EncargoProduto).IsEqualTo(IDEncargoProduto).
                OrderAsc(DALSASE.ProdutoEntrada.Columns.Pk_ProdutoEntrada).ExecuteDataSet.Tables(0)
            Dim linhas As New List(Of DTOEntradaProdutoArmazem)
            If entradas.Rows.Count > 0 Then
                Dim pe As DataRow = entradas.Rows(0)
                Dim idEntrada As Integer = pe.Try(DALSASE.ProdutoEntrada.Columns.Pk_ProdutoEntrada, 0)
                Dim porArmazem As DataTable = DALSASE.DB.Select().From(DALSASE.EntradaProdutoArmazem.Schema).
                    Where(DALSASE.EntradaProdutoArmazem.Columns.Fk_ProdutoEntrada).IsEqualTo(idEntrada).ExecuteDataSet.Tables(0)
                ' Every stored line is kept whatever its warehouse's state or sector, so IDSetor
                ' plays no part in this branch.
                For Each r As DataRow In porArmazem.Rows
                    Dim idArmazem As Integer = r.Try(DALSASE.EntradaProdutoArmazem.Columns.Fk_Armazem, 0)
                    Dim q As Double = r.Try(DALSASE.EntradaProdutoArmazem.Columns.QuantidadeEntrada, 0.0)
                    ' q fills both the fourth and the last argument, with 0 between them. A
                    ' warehouse missing from the school's list gets an empty name.
                    linhas.Add(New DTOEntradaProdutoArmazem(r.Try(DALSASE.EntradaProdutoArmazem.Columns.Pk_EntradaProdutoArmazem, 0), idArmazem, idEntrada, q,
                                                            If(nomeArmazem.ContainsKey(idArmazem), nomeArmazem(idArmazem), ""), 0, q))
                Next
                ' If DataEntrada is null, the entry date falls back to dataRDF.
                Return New DTOEntradaProdutoEntradaArmazem(idEntrada, ep.Fk_Produto, produto.NomeProduto, pe.Try(DALSASE.ProdutoEntrada.Columns.QuantidadeEntrada, 0.0),
                                                           IDEncargoProduto, pe.Try(DALSASE.ProdutoEntrada.Columns.DataEntrada, dataRDF), linhas)
            End If

            ' The blank lines follow the warehouses' NumeroOrdem.
            Dim ativos As DataTable = DALSASE.DB.Select(DALSASE.Armazem.Columns.Pk_Armazem, DALSASE.Armazem.Columns.NomeArmazem).
                From(DALSASE.Armazem.Schema).Where(DALSASE.Armazem.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(DALSASE.Armazem.Columns.ArmazemAtivo).IsEqualTo(True).
                OrderAsc(DALSASE.Armazem.Columns.NumeroOrdem).ExecuteDataSet.Tables(0)
            For Each a As DataRow In ativos.Rows
                ' AndAlso skips the lookup when IDSetor is 0. Otherwise each warehouse is loaded
                ' by key to read its sector. For example, with IDSetor 3, a warehouse whose
                ' Fk_Setor is 2 is left out.
                If IDSetor <> 0 AndAlso New DALSASE.Armazem(a.Try(DALSASE.Armazem.Columns.Pk_Armazem, 0)).Fk_Setor <> IDSetor Then Continue For
                linhas.Add(New DTOEntradaProdutoArmazem(0, a.Try(DALSASE.Armazem.Columns.Pk_Armazem, 0), 0, 0, a.Try(DALSASE.Armazem.Columns.NomeArmazem, ""), 0, 0))
            Next
            ' If no active warehouse matches, the blank entry comes back with an empty list of
            ' lines.
            Return New DTOEntradaProdutoEntradaArmazem(0, ep.Fk_Produto, produto.NomeProduto, 0, IDEncargoProduto, dataRDF, linhas)
        End Function

    End Class
End Namespace
