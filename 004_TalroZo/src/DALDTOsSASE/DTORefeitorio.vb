Namespace DALDTOsSASE
''' <summary>
''' A canteen's month: its meal days.
''' </summary>
Public Class DTORefeitorio
    Property Refeitorio_Dias As New List(Of DTORefeitorioDia)
End Class

''' <summary>
''' A canteen's meal on one day (Data_Refeicao, dd-mm-yyyy text): its kind, title and menu, revenue (fines and
''' booked tickets), meals booked and served, total and average cost, the pupils' and the others' fines, and
''' its dishes and tickets.
''' </summary>
Public Class DTORefeitorioDia

    Public Sub New(ByVal pkRefeicaoDia As Integer, ByVal dataRefeicao As String, ByVal fkTipoRefeicao As Integer, ByVal tituloRefeicao As String,
                   ByVal fkTipoEmenta As Integer, ByVal nomeTipoRefeicao As String, ByVal receitaTotal As Double, ByVal refeicoesMarcadas As Integer,
                   ByVal numeroRefeicoes As Integer, ByVal custoTotal As Double, ByVal custoMedio As Double, ByVal numeroAlunosMulta As Integer,
                   ByVal precoMultaAlunos As Double, ByVal valorMultaAlunos As Double, ByVal numeroOutrosMulta As Integer, ByVal precoMultaOutros As Double,
                   ByVal valorMultaOutros As Double, ByVal refeitorioPratos As List(Of DTORefeitorioPrato), ByVal refeitorioSenhas As List(Of DTORefeitorioSenha))
        PK_RefeicaoDia = pkRefeicaoDia
        Data_Refeicao = dataRefeicao
        FK_TipoRefeicao = fkTipoRefeicao
        Titulo_Refeicao = tituloRefeicao
        FK_TipoEmenta = fkTipoEmenta
        Nome_TipoRefeicao = nomeTipoRefeicao
        Receita_Total = receitaTotal
        Refeicoes_Marcadas = refeicoesMarcadas
        Numero_Refeicoes = numeroRefeicoes
        Custo_Total = custoTotal
        Custo_Medio = custoMedio
        Numero_AlunosMulta = numeroAlunosMulta
        Preco_MultaAlunos = precoMultaAlunos
        Valor_MultaAlunos = valorMultaAlunos
        Numero_OutrosMulta = numeroOutrosMulta
        Preco_MultaOutros = precoMultaOutros
        Valor_MultaOutros = valorMultaOutros
        Refeitorio_Pratos = refeitorioPratos
        Refeitorio_Senhas = refeitorioSenhas
    End Sub

    Property PK_RefeicaoDia As Integer
    Property Data_Refeicao As String
    Property FK_TipoRefeicao As Integer
    Property Titulo_Refeicao As String
    Property FK_TipoEmenta As Integer
    Property Nome_TipoRefeicao As String
    Property Receita_Total As Double
    Property Refeicoes_Marcadas As Integer
    ''' <summary>The meals served.</summary>
    Property Numero_Refeicoes As Integer
    Property Custo_Total As Double
    Property Custo_Medio As Double
    Property Numero_AlunosMulta As Integer
    Property Preco_MultaAlunos As Double
    Property Valor_MultaAlunos As Double
    Property Numero_OutrosMulta As Integer
    Property Preco_MultaOutros As Double
    Property Valor_MultaOutros As Double
    Property Refeitorio_Pratos As List(Of DTORefeitorioPrato)
    Property Refeitorio_Senhas As List(Of DTORefeitorioSenha)

End Class

''' <summary>
''' The canteen tickets of one kind of user (Tipo_Registo: "A" pupils, "P" teachers, "F" staff, "OAL", "OUT"
''' others) in one tier (Nome_Escalao) and level of education: the ticket's price and the meals booked and
''' their revenue.
''' </summary>
Public Class DTORefeitorioSenha
    Property Tipo_Registo As String
    Property Nome_Escalao As String
    Property FK_NivelEnsino As Integer
    Property Preco_Senha As Double
    Property Refeicoes_Marcadas As Integer
    Property Receita_Marcadas As Double
End Class

''' <summary>
''' A dish of a meal: its kind (type, name, the menu's kind of dish), description, total cost and the
''' products used.
''' </summary>
Public Class DTORefeitorioPrato

    Public Sub New(ByVal pkRefeitorioPrato As Integer, ByVal fkTipoEmentaTipoPrato As Integer, ByVal fkTipoPrato As Integer, ByVal tipoPrato As String,
                   ByVal nomeTipoPrato As String, ByVal descricaoPrato As String, ByVal custoTotal As Double, ByVal produtosUsados As List(Of DTORefeitorioPratoProdutos))
        PK_RefeitorioPrato = pkRefeitorioPrato
        FK_TipoEmentaTipoPrato = fkTipoEmentaTipoPrato
        FK_TipoPrato = fkTipoPrato
        Tipo_Prato = tipoPrato
        Nome_TipoPrato = nomeTipoPrato
        Descricao_Prato = descricaoPrato
        Custo_Total = custoTotal
        Produtos_Usados = produtosUsados
    End Sub

    Property PK_RefeitorioPrato As Integer
    Property FK_TipoEmentaTipoPrato As Integer
    Property FK_TipoPrato As Integer
    Property Tipo_Prato As String
    Property Nome_TipoPrato As String
    Property Descricao_Prato As String
    Property Custo_Total As Double
    Property Produtos_Usados As List(Of DTORefeitorioPratoProdutos)

End Class

''' <summary>
''' A product used in a dish: its configuration and name, the quantity used (and as read), unit price and
''' final price.
''' </summary>
Public Class DTORefeitorioPratoProdutos

    Public Sub New(ByVal pkRefeitorioPratoProduto As Integer, ByVal fkProdutoConfiguracao As Integer, ByVal nomeProduto As String, ByVal quantidadeUsada As Double,
                   ByVal quantidadeUsadaInicial As Double, ByVal precoUnitario As Double, ByVal precoFinal As Double)
        PK_RefeitorioPratoProduto = pkRefeitorioPratoProduto
        FK_ProdutoConfiguracao = fkProdutoConfiguracao
        Nome_Produto = nomeProduto
        Quantidade_Usada = quantidadeUsada
        Quantidade_UsadaInicial = quantidadeUsadaInicial
        Preco_Unitario = precoUnitario
        Preco_Final = precoFinal
    End Sub

    Property PK_RefeitorioPratoProduto As Integer
    Property FK_ProdutoConfiguracao As Integer
    Property Nome_Produto As String
    Property Quantidade_Usada As Double
    Property Quantidade_UsadaInicial As Double
    Property Preco_Unitario As Double
    Property Preco_Final As Double

End Class
End Namespace
