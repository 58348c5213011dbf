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

End Namespace
