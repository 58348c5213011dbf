Namespace API.PortalMatriculas.Models
''' <summary>
''' The school where the entry was placed (Colocado is the portal's yes/no text).
''' </summary>
Public Class Escola

    Public Property AnoEscolaridade As String

    Public Property CodEscola As Long

    Public Property Colocado As String

    Public Property Curso As String

    Public Property NomeEscola As String

End Class
End Namespace
