' Declares three more sioe request contracts, each requiring both CodigoSIOE and DataReferencia on
' read. One adds a required NIF, one carries only the two keys, and one adds a required
' SaidaTrabalhador record. Without Order, members serialize alphabetically, after any SIOERequest
' data members.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Web
Namespace SIOEPrivateWebService

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="GetDetalheFichaTrabalhadorRequest")>
    Public Class GetDetalheFichaTrabalhadorRequest
        Inherits SIOERequest

        <DataMember(IsRequired:=True)>
        Public Property CodigoSIOE As String

        <DataMember(IsRequired:=True)>
        Public Property DataReferencia As String

        <DataMember(IsRequired:=True)>
        Public Property NIF As String

    End Class

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="SearchSaidaTrabalhadorRequest")>
    Public Class SearchSaidaTrabalhadorRequest
        Inherits SIOERequest

        <DataMember(IsRequired:=True)>
        Public Property CodigoSIOE As String

        <DataMember(IsRequired:=True)>
        Public Property DataReferencia As String

    End Class

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="SubmitSaidaTrabalhadorRequest")>
    Public Class SubmitSaidaTrabalhadorRequest
        Inherits SIOERequest

        <DataMember(IsRequired:=True)>
        Public Property CodigoSIOE As String

        <DataMember(IsRequired:=True)>
        Public Property DataReferencia As String

        ''' <summary>
        ''' The wrapping element is in sioe, but SaidaTrabalhador's child elements are qualified
        ''' with that type's own namespace.
        ''' </summary>
        <DataMember(IsRequired:=True)>
        Public Property SaidaTrabalhador As SaidaTrabalhador

    End Class

End Namespace
