' Declares a generated XML-serializable web service type that adds no members to WSBase;
' XmlInclude lets the serializer accept WSRefeicao wherever this type appears.
Namespace Sige3ws36
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRefeicao))>  _
    Public Class EntityWrapperOfIRefeicao
        Inherits WSBase
        
    End Class
    
End Namespace
