' Holds extra enrolment answers: specific needs, and family allowance receipt and bracket, all as
' strings.
Namespace API.PortalMatriculas.Models
Public Class InformacaoAdicional

    Property NecessEspecificas As String

    Property RecebeAbonoFamilia As String

    Public Property EscalaoAbonoFamilia As String

End Class
End Namespace
