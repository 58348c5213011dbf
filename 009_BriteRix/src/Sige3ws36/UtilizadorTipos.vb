Namespace Sige3ws36
    
    ''' <summary>
    ''' XmlSerializer reads and writes each member by its exact name, case included (for example
    ''' "visitante" but "Motorista"), so renaming a member changes the XML exchanged; the numbers 0
    ''' to 8 only matter inside the code.
    ''' </summary>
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

End Namespace
