' Defines a lookup row with a key, a label, a sort position and a code of at most two characters,
' plus a default list of twelve rows built fresh on each call.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Situacao
    <PrimaryKey()>
    Public Property IdSituacao As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Situacao As String
    Public Property Ordem As Integer
    ''' <summary>
    ''' Every default Sigla fits this two-character cap; a longer code would exceed the declared
    ''' length.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.StringLength(2)>
    Public Property Sigla As String

    ''' <summary>
    ''' Ids 0 to 11 each equal their Ordem, so sorting by either gives the same sequence.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_Situacao)
      Dim _list = New List(Of D_Situacao)()
      ' Row 0 has an empty label and an empty Sigla, and it sorts ahead of every real status.
      _list.Add(New D_Situacao() With {
        .IdSituacao = 0,
        .Situacao = "",
        .Sigla = "",
        .Ordem = 0
      })
      ' Sigla codes are one or two characters long, so consumers cannot assume a fixed width: X, M
      ' and F are single letters.
      _list.Add(New D_Situacao() With {
        .IdSituacao = 1,
        .Situacao = "Matriculado",
        .Sigla = "X",
        .Ordem = 1
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 2,
        .Situacao = "Anulou Matricula",
        .Sigla = "AM",
        .Ordem = 2
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 3,
        .Situacao = "Transferido",
        .Sigla = "TR",
        .Ordem = 3
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 4,
        .Situacao = "Excluido por Faltas",
        .Sigla = "EF",
        .Ordem = 4
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 5,
        .Situacao = "Não Frequenta",
        .Sigla = "NF",
        .Ordem = 5
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 6,
        .Situacao = "Admitido a Exame",
        .Sigla = "AE",
        .Ordem = 6
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 7,
        .Situacao = "Mudou de Turma",
        .Sigla = "MT",
        .Ordem = 7
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 8,
        .Situacao = "Melhoria",
        .Sigla = "M",
        .Ordem = 8
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 9,
        .Situacao = "Assistente",
        .Sigla = "AS",
        .Ordem = 9
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 10,
        .Situacao = "Abandonou",
        .Sigla = "AB",
        .Ordem = 10
      })
      _list.Add(New D_Situacao() With {
        .IdSituacao = 11,
        .Situacao = "Falecido",
        .Sigla = "F",
        .Ordem = 11
      })
      Return _list
    End Function

  End Class

End Namespace
