' Plain data holder whose public auto-properties carry no logic or validation, so any assigned
' values, including Nothing strings and zero ids, are kept exactly as set.
Imports MilaLia.Core.Shared

Public Class ContactoSMS
    Public Property Tipo As TipoDestinatarioSMS
    Public Property IdPessoa As Integer
    Public Property Nome As String
    Public Property Telemovel As String
    Public Property IdAlunoRelacionado As Integer
    Public Property NomeAlunoRelacionado As String
    Public Property IdTurma As Integer
    Public Property NomeTurma As String
    Public Property NomeEscola As String
    Public Property Aplicacao As AppItem
End Class
