Imports MilaLia.Core


Namespace API.SIGEWeb.Models


    Public Class ApiSigeBrivozaMobiBrivoza

        Public Property MyBrivozaID As String
        Public Property ExternalID As String
        Public Property Buscas As Boolean
        Public Property Bicas As Boolean


    End Class

    ''' <summary>
    ''' All string properties start as Nothing.
    ''' </summary>
    Public Class ApiSigeBrivozaMyBrivozaID

#Region "Constrtuctor.."

        Public Sub New()

        End Sub

#End Region


        Public Property NIF As String
        Public Property ExternalID As String
        Public Property MyBrivozaID As String
        Public Property TipoUtilizador As TipodeUtilizador

    End Class

    ''' <summary>
    ''' Success needs both checks: ErroBrivoza being Nothing and Resultado.Ok; Resultado itself may
    ''' be Nothing.
    ''' </summary>
    Public Class ApiSigeBrivozaCriarCartoesResult

        Public Property IdPedidoBrivoza As Integer
        ''' <summary>
        ''' MyBrivozaID Do Utilizador 
        ''' </summary>
        Public Property MyBrivozaID As String

        ''' <summary>
        ''' Se estiver Nothing é OK
        ''' </summary>
        Public Property ErroBrivoza As Integer?

        ''' <summary>
        ''' Resultado Iform/=Inovar
        ''' </summary>
        Public Property Resultado As ApiSigeResult
        Public Property Data As DateTime

    End Class

End Namespace
