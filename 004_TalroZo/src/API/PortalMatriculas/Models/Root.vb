' Top-level response envelope: a success flag, a status code and text, and the Processes payload.
Namespace API.PortalMatriculas.Models
Public Class Root

    Public Property Result As Boolean

    Public Property StatusCode As Integer

    Public Property StatusDesc As String

    Public Property Processes As Processes

End Class
End Namespace
