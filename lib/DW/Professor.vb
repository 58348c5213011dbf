''' <summary>
''' A teacher of a class's discipline.
''' </summary>
Public Class Professor

    Public Property ID As Integer
    Public Property Nome As String
    Public Property NIF As String

    Public Sub New(id As Integer, nome As String, nif As String)
        Me.ID = id
        Me.Nome = nome
        Me.NIF = nif
    End Sub

End Class
