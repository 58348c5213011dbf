' Plain data classes describe meeting requests and contain no behaviour apart from one state
' label. PedidoAtendimento holds a single request and turns its EstadoReuniao value into display
' text. InfoPedidoAtendimento pairs one PedidoAtendimentoInfoBase with a list of such requests.
' PedidoAtendimentoInfoBase holds the student, class and contact fields that apply to the whole
' list.
Imports i9.Services
Namespace AppServices.AtendimentoService
Public Class PedidoAtendimento

    Property Id As Integer
    Property Data As Date
    Property Hora As String
    Property EstadoReuniao As Enumeracoes.EstadoReuniao
    ReadOnly Property DescricaoEstadoReuniao As String
        Get
            ' Pedida, Agendada and Recusada each return their own name. Any other EstadoReuniao
            ' value falls through to "Pedir".
            Return If(EstadoReuniao = Enumeracoes.EstadoReuniao.Pedida, "Pedida",
                   If(EstadoReuniao = Enumeracoes.EstadoReuniao.Agendada, "Agendada",
                   If(EstadoReuniao = Enumeracoes.EstadoReuniao.Recusada, "Recusada",
                   "Pedir")))
        End Get
    End Property
    Property Observacao As String
    Property ObservacaoDT As String
    Property IdAluno As Integer
    Property IdTurma As Integer
    Property IdMatricula As Integer
    Property AplicacaoOrigem As Integer
    Property TipoEnsino As Integer
    Property QRCode As String
    Property Sala As String

    ''' <summary>
    ''' Construtor sem parametros
    ''' </summary>
    Sub New()
        'Nothing to do here
    End Sub


    ''' <summary>
    ''' pkAtendimentoDT becomes Id and every other argument goes to its same-named property. QRCode
    ''' is not a parameter, so it stays Nothing until it is set separately.
    ''' </summary>
    Sub New(pkAtendimentoDT As Integer, data As Date, hora As String, estadoReuniao As Enumeracoes.EstadoReuniao,
            observacao As String, observacaoDT As String, idAluno As Integer, idTurma As Integer, idMatricula As Integer, aplicacaoOrigem As Integer, tipoEnsino As Integer,
            sala As String)

        Me.Id = pkAtendimentoDT
        Me.Data = data
        Me.Hora = hora
        Me.EstadoReuniao = estadoReuniao
        Me.Observacao = observacao
        Me.ObservacaoDT = observacaoDT
        Me.IdAluno = idAluno
        Me.IdTurma = idTurma
        Me.IdMatricula = idMatricula
        Me.AplicacaoOrigem = aplicacaoOrigem
        Me.TipoEnsino = tipoEnsino
        Me.Sala = sala
    End Sub
End Class

Public Class InfoPedidoAtendimento
    Property InfoBase As PedidoAtendimentoInfoBase
    Property Atendimentos As List(Of PedidoAtendimento)

    Sub New()
        ' The list is created here so callers can Add to it straight away. InfoBase stays Nothing
        ' until it is assigned.
        Me.Atendimentos = New List(Of PedidoAtendimento)
    End Sub
End Class

Public Class PedidoAtendimentoInfoBase
    Property IdMatricula As Integer
    Property IdAluno As Integer
    Property IdTurma As Integer
    Property NomeTurma As String
    Property NomeDT As String
    Property EmailDT As String
    Property HorarioAtendimento As String
    Property TipoEnsino As Integer

    Sub New()
    End Sub

End Class

End Namespace
