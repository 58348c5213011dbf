Option Strict On
Option Explicit On


Namespace Sige3ws36
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")>  _
    Public Enum ContaTipos
        
        '''<remarks/>
        Seleccionar
        
        '''<remarks/>
        Normal
        
        '''<remarks/>
        Subsidiada
        
        '''<remarks/>
        Artigos_de_apoio
        
        '''<remarks/>
        Livros
        
        '''<remarks/>
        SMS
        
        '''<remarks/>
        AutoConsumo
        
        '''<remarks/>
        Suplementos
        
        '''<remarks/>
        VisitasEstudo = 8
        
        '''<remarks/>
        SIGA = 9
        
        '''<remarks/>
        ParaFaturacao = 10
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")>  _
    Public Enum DiasSemana
        
        '''<remarks/>
        Domingo
        
        '''<remarks/>
        Segunda
        
        '''<remarks/>
        Terca
        
        '''<remarks/>
        Quarta
        
        '''<remarks/>
        Quinta
        
        '''<remarks/>
        Sexta
        
        '''<remarks/>
        Sabado
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")>  _
    Public Enum DocumentoLinhaTipos
        
        '''<remarks/>
        Normal
        
        '''<remarks/>
        Texto
        
        '''<remarks/>
        Valor
        
        '''<remarks/>
        Contabilidade
        
        '''<remarks/>
        Encomenda
        
        '''<remarks/>
        Entrada
        
        '''<remarks/>
        DescontoFinanceiro
        
        '''<remarks/>
        Adiantamento
        
        '''<remarks/>
        Retencao = 8
        
        '''<remarks/>
        Carregamento = 9
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Enum ProdutoIOTipo
        
        '''<remarks/>
        Entrada
        
        '''<remarks/>
        Saida
        
        '''<remarks/>
        RegularizacaoEntrada
        
        '''<remarks/>
        RegularizacaoSaida
        
        '''<remarks/>
        Devolucao
        
        '''<remarks/>
        CorreccaoStock
        
        '''<remarks/>
        DevolucaoAFornecedor
        
        '''<remarks/>
        StockInicial
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")>  _
    Public Enum ProdutoTipos
        
        '''<remarks/>
        Produto
        
        '''<remarks/>
        Servico
        
        '''<remarks/>
        Refeicao
        
        '''<remarks/>
        Prolongamento
        
        '''<remarks/>
        Prolongamento_Avulso
        
        '''<remarks/>
        Bus_Ticket
        
        '''<remarks/>
        Bus_Passe
        
        '''<remarks/>
        Bilhete
        
        '''<remarks/>
        Transportes
        
        '''<remarks/>
        Parque_PrePago
        
        '''<remarks/>
        Parque_PosPago
        
        '''<remarks/>
        Outros
        
        '''<remarks/>
        Comparticipacoes
        
        '''<remarks/>
        Seleccionar
        
        '''<remarks/>
        MateriaPrima
        
        '''<remarks/>
        AluguerEspacosAcessoPontual
        
        '''<remarks/>
        ProdutoConfecaoRefeicao
        
        '''<remarks/>
        AAAF
    End Enum
    
End Namespace
