' Plain data holder with two integer identifiers, a name, a description and a Boolean flag,
' without logic.
Namespace GalmelioDiretor
Public Class DTO_UtilizadorGalmelioDiretor
    Public Property Id As Integer
    Public Property IdUtilizador As Integer
    Public Property Nome As String
    Public Property Descricao As String
    Public Property Diretor As Boolean
End Class
End Namespace
