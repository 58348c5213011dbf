' Derives plan flags from measure flags. All the inputs default to False, and three read-only
' properties compute their values from them on each read.
Namespace DL54
    Public Class DL54_ProcessoCompletoEstadoMedidas

        Public Property MedidasAdicionais As Boolean = False
        Public Property MedidasSeletivas As Boolean = False
        Public Property AdaptacoesSignificativas As Boolean = False
        Public Property EnsinoEstruturado As Boolean = False
        Public Property DesenvolvimentoAutonomiaPessoalSocial As Boolean = False
        Public Property MedidaPIT As Boolean = False

        Public ReadOnly Property RTP As Boolean
            Get
                ' RTP is True when either selective or additional measures are set. For example,
                ' only MedidasSeletivas True gives True, and both False gives False.
                If (MedidasSeletivas = False AndAlso MedidasAdicionais = False) Then Return False
                Return True
            End Get
        End Property

        Public ReadOnly Property PEI() As Boolean
            Get
                Return Me.AdaptacoesSignificativas
            End Get
        End Property


        Public ReadOnly Property PIT() As Boolean
            Get
                ' PIT needs both PEI, which mirrors AdaptacoesSignificativas, and MedidaPIT.
                ' MedidaPIT alone gives False.
                If Me.PEI = False OrElse Me.MedidaPIT = False Then Return False
                Return True
            End Get
        End Property


    End Class
End Namespace
