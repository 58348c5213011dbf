' Defines a dimension for situation codes that adds a short abbreviation to the base dimension and
' supplies its fixed seed rows. GetDefaults builds the list with the base class's empty item
' first, followed by eleven entries whose Id and Ordem both run from 1 to 11.
Imports System.Web.ApplicationServices
Imports System.Web.Routing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.[Shared]
Imports ICSharpCode.SharpZipLib.Zip
Imports galnevex.endpoint.api
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports ServiceStack.Support.WebHost.Endpoints.Extensions
Imports i9.Services.CredentialManager
Imports MilaLia.Auxilio
Imports MilaLia.Core.Extensions


Namespace BELVONO.V1

    ''' <summary>
    ''' Classes de Dimensões para o módulo de BELVONO V1
    ''' </summary>
    Public Class D_Situacao
        Inherits DimensaoBase

        ''' <summary>
        ''' Caps Sigla at two characters, and every abbreviation seeded below ("X", "AM", …, "F")
        ''' fits within that limit.
        ''' </summary>
        <StringLength(2)>
        Public Property Sigla As String

        ''' <summary>
        ''' Retorna as situações da dimensão D_Situacao
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_Situacao)
            Dim result As New List(Of D_Situacao)
            ' The CreateEmpty item goes in before the numbered situations, so it is always at
            ' index 0.
            result.Add(CreateEmpty(Of D_Situacao)())

            ' Id, Descricao and Ordem are set by name here rather than through CreateInstance,
            ' because Sigla also has to be filled and is specific to this class.
            result.Add(New D_Situacao With {.Id = 1, .Descricao = "Matriculado", .Sigla = "X", .Ordem = 1})
            result.Add(New D_Situacao With {.Id = 2, .Descricao = "Anulou Matricula", .Sigla = "AM", .Ordem = 2})
            result.Add(New D_Situacao With {.Id = 3, .Descricao = "Transferido", .Sigla = "TR", .Ordem = 3})
            result.Add(New D_Situacao With {.Id = 4, .Descricao = "Excluido por Faltas", .Sigla = "EF", .Ordem = 4})
            result.Add(New D_Situacao With {.Id = 5, .Descricao = "Não Frequenta", .Sigla = "NF", .Ordem = 5})
            result.Add(New D_Situacao With {.Id = 6, .Descricao = "Admitido a Exame", .Sigla = "AE", .Ordem = 6})
            result.Add(New D_Situacao With {.Id = 7, .Descricao = "Mudou de Turma", .Sigla = "MT", .Ordem = 7})
            result.Add(New D_Situacao With {.Id = 8, .Descricao = "Melhoria", .Sigla = "M", .Ordem = 8})
            result.Add(New D_Situacao With {.Id = 9, .Descricao = "Assistente", .Sigla = "AS", .Ordem = 9})
            result.Add(New D_Situacao With {.Id = 10, .Descricao = "Abandonou", .Sigla = "AB", .Ordem = 10})
            result.Add(New D_Situacao With {.Id = 11, .Descricao = "Falecido", .Sigla = "F", .Ordem = 11})

            ' A new list is built on each call, so callers can change it without affecting later
            ' calls.
            Return result
        End Function
    End Class

End Namespace
