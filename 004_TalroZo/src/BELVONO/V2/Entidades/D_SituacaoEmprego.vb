' Defines a lookup row (integer key, label up to 255 characters, sort position) and a default list
' of nine rows created anew on each call.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_SituacaoEmprego
    <PrimaryKey()>
    Public Property IdSituacaoEmprego As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property SituacaoEmprego As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' Ids run from 1 to 9 and each equals its Ordem; unlike the D_ASE, D_Parentesco and D_Situacao
    ''' defaults, this list has no id-0 row with an empty label.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_SituacaoEmprego)
      Dim _list As New List(Of D_SituacaoEmprego)()

      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 1,
        .SituacaoEmprego = "Trabalhador por conta de outrem",
        .Ordem = 1
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 2,
        .SituacaoEmprego = "Trabalhador por conta própria como isolado",
        .Ordem = 2
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 3,
        .SituacaoEmprego = "Trabalhador por conta própria como empregador",
        .Ordem = 3
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 4,
        .SituacaoEmprego = "Desempregado",
        .Ordem = 4
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 5,
        .SituacaoEmprego = "Estudante",
        .Ordem = 5
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 6,
        .SituacaoEmprego = "Doméstico",
        .Ordem = 6
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 7,
        .SituacaoEmprego = "Reformado",
        .Ordem = 7
      })
      ' Id 8 (unknown situation) and id 9 (other) come after the specific categories in Ordem, so
      ' they sort at the end.
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 8,
        .SituacaoEmprego = "Situação Desconhecida",
        .Ordem = 8
      })
      _list.Add(New D_SituacaoEmprego() With {
        .IdSituacaoEmprego = 9,
        .SituacaoEmprego = "Outra",
        .Ordem = 9
      })
      Return _list
    End Function


  End Class

End Namespace
