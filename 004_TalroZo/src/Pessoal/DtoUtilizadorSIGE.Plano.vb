Namespace Pessoal
    Partial Public Class DtoUtilizadorSIGE
        ''' <summary>
        ''' False when SIGE gives the user no school (EstablecimentoID 0), as UtilsSIGE's user list sets it.
        ''' </summary>
        Public Property _TemPlano As Boolean = True

        Public Sub New(ID As Long, ExternalID As String, Processo As String, Nome As String, Nif As String,
                       NumeroCartao As String, TipoUtilizador As String, TemPlano As Boolean)
            Me.New(ID, ExternalID, Processo, Nome, Nif, NumeroCartao, TipoUtilizador)
            _TemPlano = TemPlano
        End Sub
    End Class
End Namespace
