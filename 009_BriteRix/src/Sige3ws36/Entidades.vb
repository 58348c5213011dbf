Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Sige3ws36

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSCiclo
        Inherits UpdatableEntityOfTurmaCiclo
        
        ''' <summary>
        ''' A cycle of studies. ID and ExternalID come from UpdatableEntityOfTurmaCiclo and are
        ''' written first.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' Stores the value before raising the event, so a handler that reads Nome back
                ' sees the new string. Assigning Nothing is kept as is.
                Me.nomeField = value
                ' Goes through WSBase.RaisePropertyChanged. The event fires on every assignment,
                ' even when the value is unchanged, because nothing compares it with the old one.
                ' The literal must match the property name exactly, or bound views will not
                ' refresh.
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSCiclo)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class UpdatableEntityOfTurmaCiclo
        Inherits EntityWrapperOfTurmaCiclo
        
        ''' <summary>
        ''' Backing field for ID. A Long starts at 0 and can never be Nothing.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Backing field for ExternalID. It starts as Nothing, and XmlSerializer leaves a null
        ''' string element out of the output instead of writing an empty one.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' ID is a Long and always written, so 0 is sent when it was never set.
                Me.idField = value
                ' Raised after the field is written, like Nome in WSCiclo. Setting ID to 5 twice
                ' fires two PropertyChanged events, both named "ID".
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ExternalID() As String
            Get
                Return Me.externalIDField
            End Get
            Set
                ' No trimming or validation is done, so an empty string is stored and serialized
                ' as an empty element, unlike Nothing.
                Me.externalIDField = value
                ' Listeners get "ExternalID" in the event args. That name is the property name,
                ' not the XML element name, though the two happen to match here.
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfTurmaCiclo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSCiclo)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfTurmaCiclo
        Inherits WSBase
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class WSEstablecimento
        Inherits WSBase

        ''' <summary>The school of SIGE3 and its code in MISI.</summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property ID As Long
        ''' <summary>
        ''' IDMISI is an auto-property, so setting it or ID does not raise PropertyChanged, unlike
        ''' the WSCiclo properties. An Integer that was never set is written as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property IDMISI As Integer
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class WSTotaisRefeicao
        Inherits WSBase
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class WSFechoCaixa
        Inherits WSBase
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSAcessoSala)),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class EntityWrapperOfAcessoSala
        Inherits WSBase
    End Class

End Namespace
