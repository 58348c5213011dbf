' Lookup row (integer key, label up to 255 characters, sort position) tied to a parent row.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Freguesia
    <PrimaryKey()>
    Public Property IdFreguesia As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Freguesia As String
    Public Property Ordem As Integer
    ''' <summary>
    ''' Foreign key to the primary key of D_Concelho, so each row belongs to one such parent.
    ''' </summary>
    <References(GetType(D_Concelho))>
    Public Property IdConcelho As Integer

  End Class

End Namespace
