Option Strict On
Option Explicit On


Namespace Sige3ws
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Enum TiposDocumento
        
        '''<remarks/>
        Seleccionar
        
        '''<remarks/>
        Venda_a_Dinheiro
        
        '''<remarks/>
        Venda_a_Dinheiro_Extorno
        
        '''<remarks/>
        Factura_a_Cliente
        
        '''<remarks/>
        Vale
        
        '''<remarks/>
        Vale_Extorno
        
        '''<remarks/>
        Ticket
        
        '''<remarks/>
        Ticket_Extorno
        
        '''<remarks/>
        Recibo
        
        '''<remarks/>
        Recibo_Extorno
        
        '''<remarks/>
        Nota_de_Crédito
        
        '''<remarks/>
        Nota_de_Débito
        
        '''<remarks/>
        Carregamento
        
        '''<remarks/>
        Carregamento_Extorno
        
        '''<remarks/>
        Entrega_em_Numerário
        
        '''<remarks/>
        Entrega_em_Numerário_Extorno
        
        '''<remarks/>
        Operações_Diversas
        
        '''<remarks/>
        CarregamentoMB
        
        '''<remarks/>
        Nota_de_Encomenda
        
        '''<remarks/>
        Nota_de_EncomendaExtorno
        
        '''<remarks/>
        Nota_de_Entrada
        
        '''<remarks/>
        Preparacao_Facturas
        
        '''<remarks/>
        Preparacao_NotaCredito
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UtilizadorAdicionarTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As UtilizadorAdicionarTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")>  _
    Public Enum UtilizadorGrupoTipos
        
        '''<remarks/>
        visitante
        
        '''<remarks/>
        professor
        
        '''<remarks/>
        funcionário
        
        '''<remarks/>
        aluno
        
        '''<remarks/>
        Motorista
        
        '''<remarks/>
        fornecedor
        
        '''<remarks/>
        Outro
        
        '''<remarks/>
        operador
        
        '''<remarks/>
        OperadorEscola
        
        '''<remarks/>
        Seleccionar
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UtilizadorRemoverTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As UtilizadorRemoverTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VendaCompletedEventHandler(ByVal sender As Object, ByVal e As VendaCompletedEventArgs)
End Namespace
