Namespace Enumerados
    ''' <summary>
    ''' The application modules that write audit text (BuildBySubSonic), valued as their AppItem.
    ''' </summary>
    Public Enum Modulos
        EnsinoBasico = MilaLia.Core.[Shared].AppItem.EnsinoBasico
    End Enum
End Namespace
