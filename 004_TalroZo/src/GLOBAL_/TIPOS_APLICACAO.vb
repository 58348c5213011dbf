Imports MilaLia.Core.Shared

Namespace GLOBAL_
    ''' <summary>
    ''' The applications the enrolment services tell apart, with the same values as their AppItem (AplicacaoOrigem).
    ''' </summary>
    Public Enum TIPOS_APLICACAO
        NENHUM = AppItem.none
        PROFISSIONAL = AppItem.Profissional
        EBASICO = AppItem.EnsinoBasico
        RECORRENTE = AppItem.Recorrente
    End Enum
End Namespace
