' Lookup row (integer key, label up to 255 characters, sort position) whose key D_Freguesia rows
' point at.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Concelho
    <PrimaryKey()>
    Public Property IdConcelho As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Concelho As String
    Public Property Ordem As Integer

  End Class

End Namespace
