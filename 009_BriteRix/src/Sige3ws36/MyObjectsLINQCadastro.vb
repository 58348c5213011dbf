' Enumerations for the service's XML messages: third-party kinds, document types and user group
' kinds. All three share one XML type namespace, so the XML serializer writes and reads members by
' name, while code holds their integer values.
Namespace Sige3ws36


#Region "Enumeradores"

    <System.Serializable(),
     System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/"),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.1015")>
    Public Enum TerceiroTipos
        ''' <summary>
        ''' Seleccionar takes the implicit value 0, so any unassigned TerceiroTipos field defaults
        ''' to it.
        ''' </summary>
        Seleccionar
        Cliente
        Fornecedor
    End Enum

    <System.Serializable(),
     System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/"),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.1015")>
    Public Enum TiposDocumento
        Seleccionar
        Venda_a_Dinheiro
        Venda_a_Dinheiro_Estorno
        Factura_a_Cliente
        FacturaSimplificada
        Vale
        Vale_Estorno
        Ticket
        Ticket_Estorno
        Recibo
        Recibo_Estorno
        Nota_de_Credito
        Nota_de_Debito
        Carregamento
        Carregamento_Estorno
        Entrega_em_Numerario
        Entrega_em_Numerario_Estorno
        Operacoes_Diversas
        Nota_de_Encomenda
        Nota_de_EncomendaEstorno
        Nota_de_Entrada
        Preparacao_Facturas
        Preparacao_NotaCredito
        Saida_de_Stock
        AutoConsumo
        Restituicao
        Reciboadiantamento
        DocumentoInterno
        DocumentoInternoEstorno
        RequisicaoAFornecedor
        EstornoAutoConsumo
        ''' <summary>
        ''' Implicit numbering ends with EstornoAutoConsumo at 30, so these explicit values continue
        ''' without a gap; adding a member above would shift the implicit values, and one would then
        ''' share 31.
        ''' </summary>
        Regularizacao_de_entrada = 31
        Regularizacao_de_saida = 32
        DevolucaoAFornecedor = 33
        Stock_inicial = 34
        TalaoDespesa = 35
        ConsumoMenus = 36
        AnulacaoConsumoMenus = 37
        CarregamentoSocial = 38
    End Enum

    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.1015"),
     System.Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Enum UtilizadorGrupoTipos
        visitante
        professor
        funcionario
        aluno
        Motorista
        fornecedor
        Outro
        operador
        OperadorEscola
        ''' <summary>
        ''' Unlike in the other enums, Seleccionar here is 9, and the default value 0 is visitante.
        ''' </summary>
        Seleccionar
        Inactivo
        ExAluno
    End Enum

#End Region

End Namespace
