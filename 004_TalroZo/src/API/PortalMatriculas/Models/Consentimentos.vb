Namespace API.PortalMatriculas.Models
''' <summary>
''' The guardian's answers (the portal's text) to the consents A to H.
''' </summary>
Public Class Consentimentos

    Public Property ConsentimentoA As String

    Public Property ConsentimentoB As String

    Public Property ConsentimentoC As String

    Public Property ConsentimentoD As String

    Public Property ConsentimentoE As String

    Public Property ConsentimentoF As String

    Public Property ConsentimentoG As String

    Public Property ConsentimentoH As String

End Class
End Namespace
