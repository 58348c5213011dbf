' Adds a two-character Sigla to DimensaoBase and supplies the default rows. GetDefaults returns a
' new list holding a CreateEmpty entry and eleven rows set through object initializers, each
' carrying Id, Descricao, Sigla and Ordem.
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Situacao
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        ''' <summary>
        ''' StringLength(2) bounds every Sigla. The defaults use one or two letters, such as X or
        ''' AM, so any new entry must stay within two characters.
        ''' </summary>
        <StringLength(2)>
        Public Property Sigla As String

        Public Shared Function GetDefaults() As List(Of D_Situacao)
            Dim lista = New List(Of D_Situacao)()
            ' CreateEmpty goes first, as in D_ASE and D_Parentesco. The rows after it use object
            ' initializers instead of CreateInstance so that Sigla is set along with the other
            ' fields, and Id equals Ordem in each row, 1 through 11.
            lista.Add(CreateEmpty(Of D_Situacao)())
            ' Descrição, Sigla, Ordem 
            lista.Add(New D_Situacao With {.Id = 1, .Descricao = "Matriculado", .Sigla = "X", .Ordem = 1})
            lista.Add(New D_Situacao With {.Id = 2, .Descricao = "Anulou Matricula", .Sigla = "AM", .Ordem = 2})
            lista.Add(New D_Situacao With {.Id = 3, .Descricao = "Transferido", .Sigla = "TR", .Ordem = 3})
            lista.Add(New D_Situacao With {.Id = 4, .Descricao = "Excluido por Faltas", .Sigla = "EF", .Ordem = 4})
            lista.Add(New D_Situacao With {.Id = 5, .Descricao = "Não Frequenta", .Sigla = "NF", .Ordem = 5})
            lista.Add(New D_Situacao With {.Id = 6, .Descricao = "Admitido a Exame", .Sigla = "AE", .Ordem = 6})
            lista.Add(New D_Situacao With {.Id = 7, .Descricao = "Mudou de Turma", .Sigla = "MT", .Ordem = 7})
            lista.Add(New D_Situacao With {.Id = 8, .Descricao = "Melhoria", .Sigla = "M", .Ordem = 8})
            lista.Add(New D_Situacao With {.Id = 9, .Descricao = "Assistente", .Sigla = "AS", .Ordem = 9})
            lista.Add(New D_Situacao With {.Id = 10, .Descricao = "Abandonou", .Sigla = "AB", .Ordem = 10})
            lista.Add(New D_Situacao With {.Id = 11, .Descricao = "Falecido", .Sigla = "F", .Ordem = 11})
            Return lista
        End Function

    End Class

End Namespace
