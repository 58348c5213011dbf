' Lookup row with an integer primary key, a label declared at most 255 characters long, and a sort
' position.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_AnoEscolar
    <PrimaryKey()>
    Public Property IdAnoEscolar As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property AnoEscolar As String
    Public Property Ordem As Integer

  End Class

End Namespace
