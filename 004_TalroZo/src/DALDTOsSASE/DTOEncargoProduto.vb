Namespace DALDTOsSASE
''' <summary>
''' A product line of a charge: the product, the needs report line and number it came from, VAT, quantity
''' and price (now and as first requisitioned), credit note, the warehouse entry it made, the accounting
''' allocation number and the VAT adjustment. Alterado is False for a line read from the database.
''' </summary>
Public Class DTOEncargoProduto

    Public Sub New(ByVal pkEncargoProduto As Integer, ByVal fkEncargo As Integer, ByVal fkProduto As Integer, ByVal fkRelacaoNecessidadesProduto As Integer,
                   ByVal numeroRelacaoNecessidades As Integer, ByVal nomeProduto As String, ByVal fkIva As Integer, ByVal iva As String,
                   ByVal quantidadeRequisitada As Double, ByVal precoSemIva As Double, ByVal notaCredito As Double,
                   ByVal entradaProdutoArmazem As DTOEntradaProdutoEntradaArmazem, ByVal numeroCabimento As Integer,
                   ByVal quantidadeRequisitadaInicial As Double, ByVal precoSemIvaInicial As Double, ByVal fkIvaInicial As Integer,
                   ByVal valorAcertoIvaEncargo As Double, ByVal alterado As Boolean)
        PK_EncargoProduto = pkEncargoProduto
        FK_Encargo = fkEncargo
        FK_Produto = fkProduto
        FK_RelacaoNecessidadesProduto = fkRelacaoNecessidadesProduto
        Numero_RelacaoNecessidades = numeroRelacaoNecessidades
        Nome_Produto = nomeProduto
        FK_Iva = fkIva
        Iva = iva
        Quantidade_Requisitada = quantidadeRequisitada
        Preco_SemIva = precoSemIva
        NotaCredito = notaCredito
        EntradaProdutoArmazem = entradaProdutoArmazem
        Numero_Cabimento = numeroCabimento
        QuantidadeRequisitadaInicial = quantidadeRequisitadaInicial
        PrecoSemIvaInicial = precoSemIvaInicial
        FK_IvaInicial = fkIvaInicial
        ValorAcertoIvaEncargo = valorAcertoIvaEncargo
        Me.Alterado = alterado
    End Sub

    Property PK_EncargoProduto As Integer
    Property FK_Encargo As Integer
    Property FK_Produto As Integer
    Property FK_RelacaoNecessidadesProduto As Integer
    Property Numero_RelacaoNecessidades As Integer
    Property Nome_Produto As String
    Property FK_Iva As Integer
    Property Iva As String
    Property Quantidade_Requisitada As Double
    Property Preco_SemIva As Double
    Property NotaCredito As Double
    Property EntradaProdutoArmazem As DTOEntradaProdutoEntradaArmazem
    Property Numero_Cabimento As Integer
    Property QuantidadeRequisitadaInicial As Double
    Property PrecoSemIvaInicial As Double
    Property FK_IvaInicial As Integer
    Property ValorAcertoIvaEncargo As Double
    Property Alterado As Boolean

End Class
End Namespace
