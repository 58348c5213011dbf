' Saves and looks up product entries (ProdutoEntrada) in the SASE database, and corrects a set of
' per-armazem entry quantities. SaveEntradaProduto copies a DTO onto a ProdutoEntrada record and
' returns the DTO with the record's key. The two lookup functions find entries by a
' RelacaoNecessidadesProduto key: one returns the entry key, the other returns quantities per
' armazem from a hand-extended SQL query. CorrigeEntradasProdutos rewrites matching
' EntradaProdutoArmazem rows one by one. The methods share no state and need no calling order.
Imports System.ServiceModel
Imports InovarDal
Imports InovarDal.DALSASE
Imports MilaLia.Core
Imports TalroZo.DALDTOsSASE
Imports SisoDb
Imports SubSonic

Namespace SASE
    Public Class EntradaProdutosService

        Public Function SaveEntradaProduto(d As DTOProdutoEntrada, UtilizadorLOG As String) As DTOProdutoEntrada
            ' The record is loaded by the DTO's key, and only the four mapped fields are
            ' overwritten from the DTO.
            Dim PE As New GalmelioDal.DALSASE.ProdutoEntrada(d.PK_ProdutoEntrada)
            PE.Fk_EncargoProduto = d.FK_EncargoProduto
            PE.QuantidadeEntrada = d.Quantidade
            PE.DataEntrada = d.DataEntrada


            'Controlar o Fk_RelacaoNeccesidadesProduto
            PE.Fk_RelacaoNecessidadesProduto = d._FKRelacaoNecessidadesProduto
            ' Save runs only when a mapped field changed, so an unchanged entry causes no write.
            If PE.IsDirty Then
                PE.Save(UtilizadorLOG)
            End If
            'Entrada de produto consistente!
            d.PK_ProdutoEntrada = PE.Pk_ProdutoEntrada
            Return d
        End Function

        Public Function CheckExisteEntradaProdutoParaRelacaoNecessidadas(Fk_RelacaoNecessidaseProduto As Integer) As Integer
            ' A zero key is treated as "no relation" and returns 0 without querying.
            If Fk_RelacaoNecessidaseProduto = 0 Then Return 0
            Dim mov As New MovimentoEncargoProdutoArmazem(MovimentoEncargoProdutoArmazem.Columns.Fk_RelacaoNecessidadeProduto, Fk_RelacaoNecessidaseProduto)
            ' The entry key is returned only if both a movement record and a ProdutoEntrada exist
            ' for the relation. If either is missing, the result is 0.
            If mov.IsNew Then Return 0
            Dim pe As New ProdutoEntrada(ProdutoEntrada.Columns.Fk_RelacaoNecessidadesProduto, Fk_RelacaoNecessidaseProduto)
            If pe.IsNew Then Return 0
            Return pe.Pk_ProdutoEntrada
        End Function

        Public Function GetFKArmazemQTEntradaProdutoPelaRelacaoNecessidadas(Fk_RelacaoNecessidaseProduto As Integer, VerEntradaPelaRelacaoNecessidades As Boolean) As Dictionary(Of Integer, Double)
            Dim d As New Dictionary(Of Integer, Double)
            If Fk_RelacaoNecessidaseProduto = 0 Then Return d
            Dim sqlQuery As String
            sqlQuery = DB.Select(EntradaProdutoArmazem.Fk_ArmazemColumn.QualifiedName, EntradaProdutoArmazem.QuantidadeEntradaColumn.QualifiedName).
                From(EntradaProdutoArmazem.Schema).
                InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn).
                BuildSqlStatement

            ' The builder output has no filter, so the relation condition is appended as text,
            ' with the key passed as a parameter.
            sqlQuery &= "WHERE " & ProdutoEntrada.Columns.Fk_RelacaoNecessidadesProduto & "= @Fk_RelacaoNecessidaseProduto "

            If VerEntradaPelaRelacaoNecessidades Then
                ' When the flag is set, only entries whose Fk_EncargoProduto is null or 0 are
                ' counted.
                sqlQuery &= "AND ISNULL(" & ProdutoEntrada.Columns.Fk_EncargoProduto & ",0)=0"
            End If

            Dim dt As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Sase, sqlQuery, SQL.Parameter("Fk_RelacaoNecessidaseProduto", Fk_RelacaoNecessidaseProduto))

            For Each dr As DataRow In dt.Rows
                ' Missing values fall back to armazem 0 and quantity 0.0.
                Dim FK_Armazem As Integer = dr.Try("FK_Armazem", 0)
                Dim QuantidadeEntrada As Double = dr.Try("QuantidadeEntrada", 0.0)
                ' Only the first row per armazem is kept; later rows are skipped, not summed. For
                ' example, rows (3, 5.0) and (3, 2.0) give {3: 5.0}.
                If d.ContainsKey(FK_Armazem) Then Continue For
                d.Add(FK_Armazem, QuantidadeEntrada)
            Next

            Return d
        End Function

        '2013 - Pôr as quantidade das Entradas de produtos (- porque eram estornos) na quantidade do armazem.
        Public Function CorrigeEntradasProdutos() As String
            ' This selects 2013 credit-note entries whose ProdutoEntrada quantity is negative
            ' while the linked armazem quantity is still positive.
            Dim SqlProdutos As String
            SqlProdutos = DB.Select(
                Encargo.Columns.Pk_Encargo, EncargoProduto.Columns.Pk_EncargoProduto, ProdutoEntrada.Columns.Pk_ProdutoEntrada,
                ProdutoEntrada.QuantidadeEntradaColumn.QualifiedName, EntradaProdutoArmazem.Columns.Pk_EntradaProdutoArmazem & " Pk_EntradaProdutoArmazem",
                EntradaProdutoArmazem.QuantidadeEntradaColumn.QualifiedName & " QuantidadeEntradaArmazem"
                ).
            From(EntradaProdutoArmazem.Schema).
            InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn).
            InnerJoin(EncargoProduto.Pk_EncargoProdutoColumn, ProdutoEntrada.Fk_EncargoProdutoColumn).
            InnerJoin(Encargo.Pk_EncargoColumn, EncargoProduto.Fk_EncargoColumn).
            BuildSqlStatement & " Where " &
            Encargo.Columns.AnoEconomico & " = 2013 " &
                            " And " & EncargoProduto.Columns.NotaCredito & " <> 0 " &
                            " And " & ProdutoEntrada.QuantidadeEntradaColumn.QualifiedName & " < 0 " &
                            " And " & EntradaProdutoArmazem.QuantidadeEntradaColumn.QualifiedName & " > 0"

            Dim dtProdutos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, SqlProdutos, SQL.EmptyParam)
            ' A message is returned when nothing matches; after corrections the result is an empty
            ' string.
            If dtProdutos.Rows.Count = 0 Then Return "Não existem entradas de produtos a corrigir"
            For Each drProduto As DataRow In dtProdutos.Rows
                Dim Pk_EntradaProdutoArmazem As Integer = drProduto.Try("Pk_EntradaProdutoArmazem", 0)
                Dim QuantidadeEntradaArmazem As Double = drProduto.Try("QuantidadeEntradaArmazem", 0.0)
                Dim EPA As New EntradaProdutoArmazem(Pk_EntradaProdutoArmazem)
                ' Flipping the sign aligns the armazem row with its negative entry: 4.0 becomes
                ' -4.0. Corrected rows no longer meet the "> 0" filter, so a second run finds
                ' nothing to change.
                EPA.QuantidadeEntrada = QuantidadeEntradaArmazem * -1
                EPA.Save()
            Next
            Return ""
        End Function

    End Class
End Namespace
