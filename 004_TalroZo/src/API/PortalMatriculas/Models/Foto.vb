' Carries either a photo string or, when isError is true, an error message.
Namespace API.PortalMatriculas.Models
Public Class Foto

    Property isError As Boolean

    Property ErrorMsg As String

    Property Photo As String

End Class
End Namespace
