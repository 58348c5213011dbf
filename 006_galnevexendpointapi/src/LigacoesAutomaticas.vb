''' <summary>
''' Models one app's linked-app list: each entry holds id, name, URL and key, and is available when
''' the key is non-empty.
''' </summary>
Public Class LigacoesAutomaticas
    Public Property lEnderecos As New List(Of Endereco)
End Class

Public Class Endereco
    Public Property AppId As Int32
    Public Property AppName As String
    Public Property URL As String
    Public Property Chave As String

    Function Disponivel() As Boolean
        Return Not String.IsNullOrEmpty(Chave)
    End Function

End Class
