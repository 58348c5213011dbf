' Plain data holder for one school's settings within a grouping: identifiers, codes, name, address
' fields and two flags, with no logic or validation.
Namespace GLOBAL_.Escola.Agrupamento.DTO
''' <summary>
''' Each property is auto-implemented, so unset integers read as 0, strings as Nothing and flags as
''' False.
''' </summary>
Public Class ConfiguracaoAnoLectivo

    Public Property Pk_EscolaAgrupamento As Integer

    Public Property CodigoEscola As String

    Public Property CodigoEscolaMISI As String

    Public Property NomeEscola As String

    Public Property Fk_Escola As Integer

    Public Property Fk_EscolaSede As Integer

    Public Property Activa As Boolean

    Public Property RegistoAutomatico As Boolean

    Public Property Sigla As String

    Public Property Morada As String

    Public Property Id_CodigoPostal As Integer

End Class
End Namespace
