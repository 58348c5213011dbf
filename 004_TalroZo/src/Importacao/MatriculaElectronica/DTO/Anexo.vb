' Holds a byte array with two strings, Assunto and Nome, all set together through the constructor.
Namespace Importacao.MatriculaElectronica.DTO
Public Class Anexo

    Public Property Anexo As Byte()
    Public Property Assunto As String
    Public Property Nome As String

    Sub New(ByVal anexo As Byte(), ByVal assunto As String, ByVal nome As String)
        Me.Anexo = anexo
        Me.Assunto = assunto
        Me.Nome = nome
    End Sub

End Class
End Namespace
