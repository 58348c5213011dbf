Namespace Sige3ws36
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
Public Enum AccessTypes
    
    '''<remarks/>
    Entrada
    
    '''<remarks/>
    Saida
    
    '''<remarks/>
    Indefinido
    
    '''<remarks/>
    Identificacao
    
    '''<remarks/>
    Touggle
    
    '''<remarks/>
    Nao_Entrou
    
    '''<remarks/>
    Nao_saiu
    
    '''<remarks/>
    Falta
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
Public Enum ContaTipos
    
    '''<remarks/>
    Seleccionar = 0
    
    '''<remarks/>
    Normal = 1
    
    '''<remarks/>
    Subsidiada = 2
    
    '''<remarks/>
    Artigos_de_apoio = 3
    
    '''<remarks/>
    Livros = 4
    
    '''<remarks/>
    SMS = 5
    
    '''<remarks/>
    AutoConsumo = 6
    
    '''<remarks/>
    Suplementos = 7
    
    '''<remarks/>
    VisitasEstudo = 8
    
    '''<remarks/>
    SIGA = 9
    
    '''<remarks/>
    ParaFaturacao = 10
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
Public Enum DocumentoLinhaTipos
    
    '''<remarks/>
    Normal = 0
    
    '''<remarks/>
    Texto = 1
    
    '''<remarks/>
    Valor = 2
    
    '''<remarks/>
    Contabilidade = 3
    
    '''<remarks/>
    Encomenda = 4
    
    '''<remarks/>
    Entrada = 5
    
    '''<remarks/>
    DescontoFinanceiro = 6
    
    '''<remarks/>
    Adiantamento = 7
    
    '''<remarks/>
    Retencao = 8
    
    '''<remarks/>
    Carregamento = 9
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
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
    MateriaPrima
    
    '''<remarks/>
    AluguerEspacosAcessoPontual
    
    '''<remarks/>
    ProdutoConfecaoRefeicao
    
    '''<remarks/>
    AAAF
    
    '''<remarks/>
    Seleccionar
End Enum

End Namespace
