' Pairs a message string with a System.Net HttpStatusCode.
Imports System.Net

Public Class MyResponse
    Public Property Mensagem As String
    Public Property Status As HttpStatusCode

End Class
