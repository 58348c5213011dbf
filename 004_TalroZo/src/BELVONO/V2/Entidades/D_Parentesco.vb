' Defines a lookup row (integer key, label up to 255 characters, sort position) and a default list
' of twelve entries, built fresh on each request.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Parentesco
    <PrimaryKey()>
    Public Property IdParentesco As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Parentesco As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' Every entry's id equals its Ordem except the last, so ids 0 to 10 also give display order.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_Parentesco)
      Dim _list As New List(Of D_Parentesco)

      ' Row 0 has an empty label, which gives a blank entry sorted ahead of all the others.
      _list.Add(New D_Parentesco() With {
        .IdParentesco = 0,
        .Parentesco = "",
        .Ordem = 0
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 1,
        .Parentesco = "Pai",
        .Ordem = 1
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 2,
        .Parentesco = "Mãe",
        .Ordem = 2
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 3,
        .Parentesco = "Avô",
        .Ordem = 3
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 4,
        .Parentesco = "Avó",
        .Ordem = 4
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 5,
        .Parentesco = "Irmão",
        .Ordem = 5
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 6,
        .Parentesco = "Irmã",
        .Ordem = 6
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 7,
        .Parentesco = "Tio",
        .Ordem = 7
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 8,
        .Parentesco = "Tia",
        .Ordem = 8
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 9,
        .Parentesco = "Próprio",
        .Ordem = 9
      })

      _list.Add(New D_Parentesco() With {
        .IdParentesco = 10,
        .Parentesco = "Tutor",
        .Ordem = 10
      })

      ' Id 99 leaves a gap after 10 but takes Ordem 11, so it sorts last; an entry meant to appear
      ' before it needs Ordem 11, with this row moved up.
      _list.Add(New D_Parentesco() With {
        .IdParentesco = 99,
        .Parentesco = "Outro",
        .Ordem = 11
      })

      Return _list
    End Function

  End Class

End Namespace
