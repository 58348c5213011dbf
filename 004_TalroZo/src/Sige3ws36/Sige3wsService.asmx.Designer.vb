Namespace Sige3ws36
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum UtilizadorTipos
        
        '''<remarks/>
        visitante = 0
        
        '''<remarks/>
        professor = 1
        
        '''<remarks/>
        funcionario = 2
        
        '''<remarks/>
        aluno = 3
        
        '''<remarks/>
        Motorista = 4
        
        '''<remarks/>
        fornecedor = 5
        
        '''<remarks/>
        Outro = 6
        
        '''<remarks/>
        ExAluno = 7
        
        '''<remarks/>
        Seleccionar = 8
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum UtilizadorGrupoTipos
        
        '''<remarks/>
        visitante = 0
        
        '''<remarks/>
        professor = 1
        
        '''<remarks/>
        funcionario = 2
        
        '''<remarks/>
        aluno = 3
        
        '''<remarks/>
        Motorista = 4
        
        '''<remarks/>
        fornecedor = 5
        
        '''<remarks/>
        Outro = 6
        
        '''<remarks/>
        operador = 7
        
        '''<remarks/>
        OperadorEscola = 8
        
        '''<remarks/>
        Inactivo = 9
        
        '''<remarks/>
        ExAluno = 10
        
        '''<remarks/>
        Seleccionar = 11
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum TiposDocumento
        
        '''<remarks/>
        Seleccionar = 0
        
        '''<remarks/>
        Venda_a_Dinheiro = 1
        
        '''<remarks/>
        Venda_a_Dinheiro_Estorno = 2
        
        '''<remarks/>
        Factura_a_Cliente = 3
        
        '''<remarks/>
        FacturaSimplificada = 4
        
        '''<remarks/>
        Vale = 5
        
        '''<remarks/>
        Vale_Estorno = 6
        
        '''<remarks/>
        Ticket = 7
        
        '''<remarks/>
        Ticket_Estorno = 8
        
        '''<remarks/>
        Recibo = 9
        
        '''<remarks/>
        Recibo_Estorno = 10
        
        '''<remarks/>
        Nota_de_Credito = 11
        
        '''<remarks/>
        Nota_de_Debito = 12
        
        '''<remarks/>
        Carregamento = 13
        
        '''<remarks/>
        Carregamento_Estorno = 14
        
        '''<remarks/>
        Entrega_em_Numerario = 15
        
        '''<remarks/>
        Entrega_em_Numerario_Estorno = 16
        
        '''<remarks/>
        Operacoes_Diversas = 17
        
        '''<remarks/>
        Nota_de_Encomenda = 18
        
        '''<remarks/>
        Nota_de_EncomendaEstorno = 19
        
        '''<remarks/>
        Nota_de_Entrada = 20
        
        '''<remarks/>
        Preparacao_Facturas = 21
        
        '''<remarks/>
        Preparacao_NotaCredito = 22
        
        '''<remarks/>
        Saida_de_Stock = 23
        
        '''<remarks/>
        AutoConsumo = 24
        
        '''<remarks/>
        Restituicao = 25
        
        '''<remarks/>
        Reciboadiantamento = 26
        
        '''<remarks/>
        DocumentoInterno = 27
        
        '''<remarks/>
        DocumentoInternoEstorno = 28
        
        '''<remarks/>
        RequisicaoAFornecedor = 29
        
        '''<remarks/>
        EstornoAutoConsumo = 30
        
        '''<remarks/>
        Regularizacao_de_entrada = 31
        
        '''<remarks/>
        Regularizacao_de_saida = 32
        
        '''<remarks/>
        DevolucaoAFornecedor = 33
        
        '''<remarks/>
        Stock_inicial = 34
        
        '''<remarks/>
        TalaoDespesa = 35
        
        '''<remarks/>
        ConsumoMenus = 36
        
        '''<remarks/>
        AnulacaoConsumoMenus = 37
        
        '''<remarks/>
        CarregamentoSocial = 38
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum TerceiroTipos
        
        '''<remarks/>
        Seleccionar = 0
        
        '''<remarks/>
        Cliente = 1
        
        '''<remarks/>
        Fornecedor = 2
    End Enum
End Namespace
