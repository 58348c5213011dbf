Namespace SubAutorizacaoSaidaDaEscola
    ''' <summary>
    ''' Which leaving authorisations the form leaves out.
    ''' </summary>
    Public Class Formula
        ''' <summary>
        ''' Each flag carries the name of a leaving field of EBBM00.Formula (Acompanhado, Furos,
        ''' HoraAlmoco, Intervalos, Livre, UltimoTempo).
        ''' </summary>
        Public Property Suprime_Acompanhado As Boolean
        Public Property Suprime_Furos As Boolean
        Public Property Suprime_HoraAlmoco As Boolean
        Public Property Suprime_Intervalos As Boolean
        Public Property Suprime_Livre As Boolean
        Public Property Suprime_UltimoTempo As Boolean
    End Class
End Namespace
