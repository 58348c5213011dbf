' A user record built from a user ID and name; the constructor leaves Id at 0.
Namespace Global.InovarDal.QuestionariosCommonObjects
Public Class QUtilizador
    Public Property Id As Integer
    Public Property IDUtilizador As Integer
    Public Property Nome As String

    Public Sub New(ByVal idUtilizador As Integer, ByVal nome As String)
        Me.IDUtilizador = idUtilizador
        Me.Nome = nome
    End Sub

End Class
End Namespace
