' Carries a success flag, a message and a list of users as one response object, with all three set
' by the constructor.
Namespace API.SIGEWeb
Public Class responseUtilizadores
    Public Property Response As Boolean
    Public Property Message As String
    Public Property Utilizadores As List(Of objUtilizador)

    Public Sub New(Response As Boolean, Message As String, Utilizadores As List(Of objUtilizador))
        Me.Response = Response
        Me.Message = Message
        Me.Utilizadores = Utilizadores
    End Sub
End Class
End Namespace
