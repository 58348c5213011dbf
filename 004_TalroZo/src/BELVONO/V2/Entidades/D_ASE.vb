' Defines a lookup row (integer key, label of at most 255 characters, sort position) and a
' built-in set of default rows.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_ASE
    <PrimaryKey()>
    Public Property IdASE As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property ASE As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' Returns a fresh list on each call; row 0 carries an empty label, and ids 1 to 3 equal their
    ''' Ordem.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_ASE)
      Dim _list = New List(Of D_ASE)()
      _list.Add(New D_ASE() With {
        .IdASE = 0,
        .ASE = "",
        .Ordem = 0
      })
      _list.Add(New D_ASE() With {
        .IdASE = 1,
        .ASE = "A",
        .Ordem = 1
      })
      _list.Add(New D_ASE() With {
        .IdASE = 2,
        .ASE = "B",
        .Ordem = 2
      })
      _list.Add(New D_ASE() With {
        .IdASE = 3,
        .ASE = "C",
        .Ordem = 3
      })
      Return _list
    End Function


  End Class

End Namespace
