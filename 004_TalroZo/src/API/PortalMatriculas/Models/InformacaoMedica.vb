' Holds the medical section of an entry, which carries only an emergency contact string.
Namespace API.PortalMatriculas.Models
Public Class InformacaoMedica

    Public Property ContactoEmergencia As String

End Class
End Namespace
