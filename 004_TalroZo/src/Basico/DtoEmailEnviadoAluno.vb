' Data record for one email sent about a student, holding the student's identity, BCC text, send
' day, success flag and error text.
Namespace Aniversarios
Public Class DtoEmailEnviadoAluno
    Public Property FK_Aluno As Integer
    Public Property NumeroProcesso As Integer
    Public Property Nome As String
    Public Property EnviadoParaEE As Boolean
    Public Property BCC As String
    Public Property Dia As DateTime
    Public Property EnvioComSucesso As Boolean
    Public Property ErroEnvio As String
End Class
End Namespace
