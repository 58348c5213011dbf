' String codes for process type: enrolments, transfers and specialised artistic teaching.
Namespace API.PortalMatriculas.Models
Public Class ProcessType

    Public Const Matriculas As String = "M"
    Public Const Transferencias As String = "T"
    Public Const EnsinoArtisticoEspecializado As String = "EAE"

End Class
End Namespace
