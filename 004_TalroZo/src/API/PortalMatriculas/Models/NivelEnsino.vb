' Integer teaching-level codes, the type that AnosParaImportacao.NivelEnsino stores.
Namespace API.PortalMatriculas.Models
Public Class NivelEnsino

    Public Const PreEscolar As Integer = 1
    Public Const Basico As Integer = 2
    Public Const Secundario As Integer = 3

End Class
End Namespace
