Namespace API.PortalMatriculas.Models
''' <summary>
''' The school year the entry asks for.
''' </summary>
Public Class AnoDeMatricula

End Class
End Namespace
