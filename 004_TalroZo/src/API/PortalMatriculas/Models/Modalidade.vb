' Groups the modality codes as string constants, for comparison with Modalidade fields.
Namespace API.PortalMatriculas.Models
Public Class Modalidade

    Public Const SemModalidade As String = ""
    Public Const PreEscolar As String = ""
    Public Const CientificoHumanistico As String = "CCH"
    Public Const Profissional As String = "CP"
    ''' <summary>
    ''' This code is the same string as ProcessType.EnsinoArtisticoEspecializado.
    ''' </summary>
    Public Const ArtisticoEspecializado As String = "EAE"
    Public Const BasicoGeral As String = "EBG"
    Public Const PIEF As String = "PIEF"
    Public Const CEF As String = "CEF"
    Public Const PlanosProprios As String = "CT"
    Public Const PEI As String = "PEI"

End Class
End Namespace
