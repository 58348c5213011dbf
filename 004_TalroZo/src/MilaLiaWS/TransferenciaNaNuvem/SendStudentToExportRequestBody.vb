' Holds the body of a request that sends a byte array with a process number and sender and
' receiver identifiers, serialized as a data contract whose members appear in fixed order 0 to 3.
' Callers can fill every field through the four-argument constructor, or create an empty instance
' and set the public fields one by one.
Option Strict On
Option Explicit On


Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Web.Services.Protocols
Imports System.Runtime.Serialization

Namespace MilaLiaWS.TransferenciaNaNuvem
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SendStudentToExportRequestBody
        
        ''' <summary>
        ''' When Nothing, this is left out of the message because EmitDefaultValue is false; the
        ''' same holds for both identifiers below.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public ficheiro() As Byte
        
        ''' <summary>
        ''' Always written, even when 0, because EmitDefaultValue keeps its default of true here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public process As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public senderID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3, EmitDefaultValue:=false)>  _
        Public receiverID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the arguments directly with no checks, so Nothing values reach the fields and
        ''' are then left out when serialized.
        ''' </summary>
        Public Sub New(ByVal ficheiro() As Byte, ByVal process As Integer, ByVal senderID As String, ByVal receiverID As String)
            MyBase.New
            Me.ficheiro = ficheiro
            Me.process = process
            Me.senderID = senderID
            Me.receiverID = receiverID
        End Sub
    End Class
    
End Namespace
