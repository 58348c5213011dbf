' Lookup row with an integer primary key, a label up to 255 characters, and a sort position.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Curso
    <PrimaryKey()>
    Public Property IdCurso As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Curso As String
    Public Property Ordem As Integer


  End Class

End Namespace
