' Lookup row with an integer key, a label up to 255 characters, a sort position and a code limited
' to five characters.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Nacionalidade
    <PrimaryKey()>
    Public Property IdNacionalidade As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Nacionalidade As String
    Public Property Ordem As Integer
    <System.ComponentModel.DataAnnotations.StringLength(5)>
    Public Property Sigla As String

  End Class

End Namespace
