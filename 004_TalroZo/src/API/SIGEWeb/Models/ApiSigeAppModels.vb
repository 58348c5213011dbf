Namespace API.SIGEWeb.Models

    ''' <summary>
    ''' What GetUsersInfoV2 is asked about for each student: the local id, the NIF and the process
    ''' number.
    ''' </summary>
    Public Class AlunosInovarInfo
        Public Property ExternalID As Integer
        Public Property NIF As String
        Public Property Processo As Integer
    End Class

    ''' <summary>
    ''' The replies of the SIGE app routes (UtilizadoresApp and Refeicoes): each holds the fields of
    ''' one JSON object by name, as the service sends them, and is handed on to the caller
    ''' unchanged; nothing here reads them.
    ''' </summary>
    Public Class ApiSigeAppUserInfo
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiSigeUtilizadorConta
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiSigeMovimento
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiSigeMovimentoDetalhe
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiRefeicao
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiEmenta
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiEmentasDoDia
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiPeriodoInfo
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class ApiRefeicaoMarcada
        Inherits Dictionary(Of String, Object)
    End Class

    ''' <summary>
    ''' The items the caller sends to EmentasDoDia and Marcar, as JSON bodies: one field a key.
    ''' </summary>
    Public Class ApiEmentaDoDia
        Inherits Dictionary(Of String, Object)
    End Class

    Public Class RefeicoesInfo
        Inherits Dictionary(Of String, Object)
    End Class

End Namespace
