Namespace EnsinoBasico.Notificacao.AdministradorDocente.DTO
    ''' <summary>
    ''' Read state of one teacher for one notification; values are fixed at construction.
    ''' </summary>
    Public Class NotificacaoDocente

        Public ReadOnly Property NIF As String
        Public ReadOnly Property Docente As String
        ''' <summary>
        ''' Retorna a data e hora que a notificação foi lida.
        ''' </summary>
        Public ReadOnly Property LidaA As Nullable(Of Date)

        ''' <summary>
        ''' Indica se um docente já recebeu uma dada notificação.
        ''' </summary>
        Public ReadOnly Property Notificado As Boolean
            Get
                ' Derived from LidaA: Nothing means not yet read and gives False, while any date
                ' gives True.
                Return LidaA.HasValue
            End Get
        End Property

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="nif">O NIF do docente.</param>
        ''' <param name="docente">O nome do docente.</param>
        ''' <param name="lidaA">Data e hora de leitura da notificação.</param>
        Public Sub New(nif As String, docente As String, lidaA As Nullable(Of Date))
            Me.NIF = nif
            Me.Docente = docente
            Me.LidaA = lidaA
        End Sub
    End Class
End Namespace

Namespace EnsinoBasico.Notificacao.AdministradorDocente.DTO
    ''' <summary>
    ''' Sender's read-only view of a notification with its reading totals, e.g. 3 readings of 10
    ''' recipients.
    ''' </summary>
    Public Class NotificacaoDoEmissor
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property Data As Date
        Public ReadOnly Property Texto As String

        ''' <summary>
        ''' O número de pessoas que leram a notificação.
        ''' </summary>
        Public ReadOnly Property ContagemLeituras As Integer
        ''' <summary>
        ''' Número de pessoas às quais a notificação foi enviada.
        ''' </summary>
        Public ReadOnly Property ContagemNotificados As Integer

        ''' <summary>
        ''' O construtor.
        ''' </summary>
        ''' <param name="id">ID da notificação.</param>
        ''' <param name="data">Data e Hora a que a notificação foi criada.</param>
        ''' <param name="texto">Conteúdo em formato HTML do corpo da notificação.</param>
        ''' <param name="numLeituras">Número de pessoas que leram a notificação.</param>
        ''' <param name="numNotificados">Número de pessoas às quais a notificação foi enviada.</param>
        Public Sub New(id As Integer, data As Date, texto As String, numLeituras As Integer, numNotificados As Integer)
            Me.ID = id
            Me.Data = data
            Me.Texto = texto
            ' Both counts are stored exactly as given and are not checked against each other or
            ' for negative values.
            Me.ContagemLeituras = numLeituras
            Me.ContagemNotificados = numNotificados
        End Sub
    End Class
End Namespace
