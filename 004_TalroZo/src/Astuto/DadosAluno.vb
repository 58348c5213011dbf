' Holds one student's record in settable properties, whose defaults give a new instance zero,
' empty strings and a fixed postal code.
Imports System.Collections.Generic

Namespace Astuto
Public Class DadosAluno
  Public Property N_Processo() As Integer = 0
  Public Property Nome() As String = ""
  Public Property NIF() As String = ""
  Public Property Morada() As String = ""
  Public Property CodigoPostal() As String = "0000-000"
  Public Property Localidade() As String = ""
  Public Property Escalao() As String = ""
  Public Property Turma() As String = ""
  Public Property EncarregadoEducacao() As String = ""
  Public Property Email() As String = ""
  ''' <summary>
  ''' Each instance gets its own empty list, so entries can be added at once.
  ''' </summary>
  Public Property AutorizacaoSaida() As New List(Of String)
End Class
End Namespace
