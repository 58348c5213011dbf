Namespace EnsinoBasico.Notificacao.DTO
    ''' <summary>
    ''' Read-only view of a notification for its recipient; all values are set once in the
    ''' constructor and cannot change afterwards.
    ''' </summary>
    Public Class NotificacaoParaReceptor
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property Data As Date
        Public ReadOnly Property Emissor As String
        ''' <summary>
        ''' O conteúdo de texto do corpo da notificação.
        ''' </summary>
        Public ReadOnly Property Texto As String

        ''' <summary>
        ''' O construtor
        ''' </summary>
        ''' <param name="id">O ID da notificação.</param>
        ''' <param name="data">A data a qual a notificação foi emitida/criada.</param>
        ''' <param name="emissor">Quem emitiu a notificação.</param>
        ''' <param name="texto">Conteúdo de texto do corpo da notificação.</param>
        Public Sub New(id As Integer, data As Date, emissor As String, texto As String)
            Me.ID = id
            Me.Data = data
            Me.Emissor = emissor
            Me.Texto = texto
        End Sub

    End Class
End Namespace
