' Summary row for sent SMS grouped by date and message, built with the empty constructor and
' filled through its properties.
Namespace DALDTOs
Public Class DTOSMSEnviadoAgrupado

    Public Sub New()

    End Sub
    Public Property Data As Date
    Public Property Mensagem As String
    Public Property NumDestinatarios As Integer

End Class
End Namespace
