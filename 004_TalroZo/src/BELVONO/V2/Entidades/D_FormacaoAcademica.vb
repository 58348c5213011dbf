' Defines a lookup row (integer key, label up to 255 characters, sort position) and a built-in
' list of default entries whose display order comes from Ordem, not from the id.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_FormacaoAcademica
    <PrimaryKey()>
    Public Property IdFormacaoAcademica As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property FormacaoAcademica As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' Builds a fresh list on each call. Ids do not follow Ordem: they fall from 10 to 1 as Ordem
    ''' rises from 0 to 8, then ids 5, 99 and 98 take Ordem 9 to 11, so sorting by id and sorting by
    ''' Ordem give different sequences.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_FormacaoAcademica)
      Dim _list As New List(Of D_FormacaoAcademica)

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 10,
        .FormacaoAcademica = "Sem Habilitações",
        .Ordem = 0
      })

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 9,
        .FormacaoAcademica = "Básico (1º ciclo)",
        .Ordem = 1
      })

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 8,
        .FormacaoAcademica = "Básico (2º ciclo)",
        .Ordem = 2
      })

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 7,
        .FormacaoAcademica = "Básico (3º ciclo)",
        .Ordem = 3
      })

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 6,
        .FormacaoAcademica = "Secundário",
        .Ordem = 4
      })
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 4,
        .FormacaoAcademica = "Bacharelato",
        .Ordem = 5
      })
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 3,
        .FormacaoAcademica = "Licenciatura",
        .Ordem = 6
      })
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 2,
        .FormacaoAcademica = "Mestrado",
        .Ordem = 7
      })
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 1,
        .FormacaoAcademica = "Doutoramento",
        .Ordem = 8
      })
      ' Id 5 breaks the descending id run: it comes after id 1 (Ordem 8) at Ordem 9.
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 5,
        .FormacaoAcademica = "Pós-graduação",
        .Ordem = 9
      })

      ' Ids 99 and 98 lie outside the 1 to 10 range and take the last two Ordem slots; no entry in
      ' this list uses id 0.
      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 99,
        .FormacaoAcademica = "Outra",
        .Ordem = 10
      })

      _list.Add(New D_FormacaoAcademica() With {
        .IdFormacaoAcademica = 98,
        .FormacaoAcademica = "Formação Desconhecida",
        .Ordem = 11
      })
      Return _list
    End Function

  End Class

End Namespace
