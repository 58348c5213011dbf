Namespace API.PortalMatriculas.Models
''' <summary>
''' The portal's address and the credentials of its API.
''' </summary>
Public Class Config

    Public Property BaseUrl As String

    Public Property User As String

    Public Property Pass As String

    Public Property KeyFoto As String

End Class
End Namespace
