' Empty class kept only to redirect callers to GLOBAL_.GamaIPService.
Namespace EnsinoBasico

    ''' <summary>
    ''' True makes any use a compile error, not a warning.
    ''' </summary>
    <Obsolete("Este service agora está em GLOBAL_.GamaIPService", True)>
    Public Class GamaIPService

    End Class

End Namespace
