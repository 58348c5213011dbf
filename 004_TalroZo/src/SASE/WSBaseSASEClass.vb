Namespace SASE
    ''' <summary>
    ''' Base of the SASE web services (ImpressoesService derives from it); its callers use no member of it.
    ''' </summary>
    Public Class WSBaseSASEClass
    End Class
End Namespace
