Namespace API.PortalMatriculas.Models
''' <summary>
''' The student's previous school year.
''' </summary>
Public Class AnoAnterior

    Public Property MotivoTransferencia As String

End Class
End Namespace
