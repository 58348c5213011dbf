' Lookup row holding an integer primary key, a label limited to 255 characters, and an Ordem sort
' position.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_ClasseProfissao
    <PrimaryKey()>
    Public Property IdClasseProfissao As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property ClasseProfissao As String
    Public Property Ordem As Integer


  End Class

End Namespace
