' Data classes that carry SOAP messages of the SIGE web service, serialized with XmlSerializer in
' the tempuri.org namespace. Each class stores values in private fields behind properties whose
' Order attribute fixes the sequence of XML elements. Each setter stores the value and then raises
' PropertyChanged with the property's name, so bound views see every assignment. WSDisciplina
' travels in subject lookups and saves, and Result, ResultOfBoolean and ResultOfInt64 share an Ok
' and Message pair alongside their payload. WSNotasDisciplinas nests a WSDisciplina beside
' per-period values.
Option Strict On
Option Explicit On


Namespace Sige3ws36
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSDisciplina
        Inherits UpdatableEntityOfDisciplina
        
        ''' <summary>
        ''' Backing field for Nome; ImportacaoFaltaSige compares it against a local subject's full
        ''' name to find a match.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Backing field for Sigla, filled from the local short name when a subject is created.
        ''' </summary>
        Private siglaField As String
        
        ''' <summary>
        ''' Background color of the subject, held as a Color instance and serialized as a nested
        ''' element.
        ''' </summary>
        Private colorBackField As Color
        
        ''' <summary>
        ''' Text color, serialized after ColorBack because of its higher Order.
        ''' </summary>
        Private colorTextField As Color
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' No equality check precedes the notification, so assigning the same value again
                ' still raises PropertyChanged.
                Me.nomeField = value
                ' RaisePropertyChanged is not declared in WSDisciplina, so it comes from the
                ' UpdatableEntityOfDisciplina base.
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Sigla() As String
            Get
                Return Me.siglaField
            End Get
            Set
                ' Stored as given; nothing here limits length or content.
                Me.siglaField = value
                Me.RaisePropertyChanged("Sigla")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ColorBack() As Color
            Get
                Return Me.colorBackField
            End Get
            Set
                ' Stores the reference itself, so the caller and this entity share one Color
                ' object.
                Me.colorBackField = value
                Me.RaisePropertyChanged("ColorBack")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property ColorText() As Color
            Get
                Return Me.colorTextField
            End Get
            Set
                ' The name passed matches the property, so handlers can filter on PropertyName.
                Me.colorTextField = value
                Me.RaisePropertyChanged("ColorText")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Color
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Color declares no data properties of its own; it only provides change notification.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden backing field of the event. Copying it to a local
            ' first means a handler removed between the check and the call cannot leave a null
            ' delegate to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the notification is skipped, so setters cost only the field
            ' write.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Result
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Success flag of a service call; ImportacaoFaltaSige reads an Ok flag to decide whether
        ''' to return Message or an ID.
        ''' </summary>
        Private okField As Boolean
        
        ''' <summary>
        ''' Text accompanying the outcome, read when Ok is False.
        ''' </summary>
        Private messageField As String
        
        ''' <summary>
        ''' Extra flag sent alongside Ok; this client code never reads it.
        ''' </summary>
        Private cancelField As Boolean
        
        ''' <summary>
        ''' Untyped payload; XmlSerializer can write it only as a type it knows.
        ''' </summary>
        Private dadosField As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Ok() As Boolean
            Get
                Return Me.okField
            End Get
            Set
                ' Each assignment, even during deserialization, passes through this setter and
                ' raises the event.
                Me.okField = value
                Me.RaisePropertyChanged("Ok")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Cancel() As Boolean
            Get
                Return Me.cancelField
            End Get
            Set
                ' Follows the same store-then-notify pattern as the other setters in this class.
                Me.cancelField = value
                Me.RaisePropertyChanged("Cancel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Dados() As Object
            Get
                Return Me.dadosField
            End Get
            Set
                ' The object is kept by reference, with no copy or type check.
                Me.dadosField = value
                Me.RaisePropertyChanged("Dados")
            End Set
        End Property
        
        ''' <summary>
        ''' Event declared again in each class, since these classes do not share a base with it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy pattern as in Color, so removing a handler during a notification
            ' cannot make the call fail.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSNotasDisciplinas
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nested subject, serialized as a full WSDisciplina element before the numeric fields.
        ''' </summary>
        Private disciplinaField As WSDisciplina
        
        ''' <summary>
        ''' Integer counters come in two groups of three, one value per suffix Primeiro, Segundo and
        ''' Terceiro.
        ''' </summary>
        Private fJPrimeiroPeriodoField As Integer
        
        Private fJSegundoPeriodoField As Integer
        
        Private fJTerceiroPeriodoField As Integer
        
        ''' <summary>
        ''' Second group of per-period integers, serialized after all three FJ values.
        ''' </summary>
        Private fIPrimeiroPeriodoField As Integer
        
        Private fISegundoPeriodoField As Integer
        
        Private fITerceiroPeriodoField As Integer
        
        ''' <summary>
        ''' Nota values are strings, so any text the service sends is kept without numeric parsing.
        ''' </summary>
        Private notaPrimeiroPeriodoField As String
        
        Private notaSegundoPeriodoField As String
        
        Private notaTerceiroPeriodoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Disciplina() As WSDisciplina
            Get
                Return Me.disciplinaField
            End Get
            Set
                ' Replacing the nested subject raises one notification for Disciplina; changes
                ' inside it notify only its own subscribers.
                Me.disciplinaField = value
                Me.RaisePropertyChanged("Disciplina")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property FJPrimeiroPeriodo() As Integer
            Get
                Return Me.fJPrimeiroPeriodoField
            End Get
            Set
                ' Integers default to 0, so an unset period cannot be told apart from a zero
                ' count.
                Me.fJPrimeiroPeriodoField = value
                Me.RaisePropertyChanged("FJPrimeiroPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property FJSegundoPeriodo() As Integer
            Get
                Return Me.fJSegundoPeriodoField
            End Get
            Set
                Me.fJSegundoPeriodoField = value
                Me.RaisePropertyChanged("FJSegundoPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property FJTerceiroPeriodo() As Integer
            Get
                Return Me.fJTerceiroPeriodoField
            End Get
            Set
                Me.fJTerceiroPeriodoField = value
                Me.RaisePropertyChanged("FJTerceiroPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property FIPrimeiroPeriodo() As Integer
            Get
                Return Me.fIPrimeiroPeriodoField
            End Get
            Set
                ' Order 4 places this field after the three FJ elements in the XML.
                Me.fIPrimeiroPeriodoField = value
                Me.RaisePropertyChanged("FIPrimeiroPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property FISegundoPeriodo() As Integer
            Get
                Return Me.fISegundoPeriodoField
            End Get
            Set
                Me.fISegundoPeriodoField = value
                Me.RaisePropertyChanged("FISegundoPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property FITerceiroPeriodo() As Integer
            Get
                Return Me.fITerceiroPeriodoField
            End Get
            Set
                Me.fITerceiroPeriodoField = value
                Me.RaisePropertyChanged("FITerceiroPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property NotaPrimeiroPeriodo() As String
            Get
                Return Me.notaPrimeiroPeriodoField
            End Get
            Set
                ' Order 7 starts the three Nota elements, which close the message.
                Me.notaPrimeiroPeriodoField = value
                Me.RaisePropertyChanged("NotaPrimeiroPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property NotaSegundoPeriodo() As String
            Get
                Return Me.notaSegundoPeriodoField
            End Get
            Set
                Me.notaSegundoPeriodoField = value
                Me.RaisePropertyChanged("NotaSegundoPeriodo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property NotaTerceiroPeriodo() As String
            Get
                Return Me.notaTerceiroPeriodoField
            End Get
            Set
                ' Last element of the class, at Order 9.
                Me.notaTerceiroPeriodoField = value
                Me.RaisePropertyChanged("NotaTerceiroPeriodo")
            End Set
        End Property
        
        ''' <summary>
        ''' Consumers subscribe here to be told of any property change on this object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Snapshot of the delegate list, taken before it is tested and invoked.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ResultOfBoolean
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Boolean payload of a call; read it only together with Ok.
        ''' </summary>
        Private valueField As Boolean
        
        ''' <summary>
        ''' Ok is independent of Value, so Value False with Ok True is a valid pair.
        ''' </summary>
        Private okField As Boolean
        
        Private messageField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set
                ' Store-then-notify, with no comparison against the old value.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Ok() As Boolean
            Get
                Return Me.okField
            End Get
            Set
                Me.okField = value
                Me.RaisePropertyChanged("Ok")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                ' Message is serialized last, at Order 2.
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        ''' <summary>
        ''' Each result class carries its own PropertyChanged event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy guard as in the other classes of this namespace.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ResultOfInt64
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Long maps the service's 64-bit integer payload.
        ''' </summary>
        Private valueField As Long
        
        ''' <summary>
        ''' Success flag, independent of Value; Value stays 0 when the service sends none.
        ''' </summary>
        Private okField As Boolean
        
        Private messageField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Long
            Get
                Return Me.valueField
            End Get
            Set
                ' Any Long is accepted; no range check is made.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Ok() As Boolean
            Get
                Return Me.okField
            End Get
            Set
                Me.okField = value
                Me.RaisePropertyChanged("Ok")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                ' A Nothing message is stored as is.
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        ''' <summary>
        ''' Event raised by every setter of this class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                ' Handlers run synchronously on the thread that called the setter.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
