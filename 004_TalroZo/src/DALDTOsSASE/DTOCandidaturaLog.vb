Namespace DALDTOsSASE
''' <summary>
''' One entry of an application's history (CandidaturasService.GetCandidaturaLOG): the application before
''' (_Inicial) and after (_Atual) a change, with the school year's and tier's names, when, by whom (Modificador:
''' who acted for Utilizador) and the kind of change (TipoLOG).
''' </summary>
Public Class DTOCandidaturaLog
    ''' <summary>
    ''' Each _Inicial property pairs with an _Atual property of the same name, giving sixteen
    ''' before-and-after pairs. A field changed when the two values of its pair differ.
    ''' </summary>
    Public Property PK_CandidaturasLog As Integer
    ''' <summary>
    ''' The school year, class and tier are held as text rather than as keys, so they are compared
    ''' as strings.
    ''' </summary>
    Public Property AnoEscolar_Inicial As String
    Public Property NomeTurma_Inicial As String
    Public Property Escalao_Inicial As String
    ''' <summary>
    ''' EscAbonoFamilia is an Integer level, while Escalao is text. Each pair uses the same type in
    ''' both halves, so the halves compare directly.
    ''' </summary>
    Public Property EscAbonoFamilia_Inicial As Integer
    Public Property MudouEscalaoManual_Inicial As Boolean
    ''' <summary>
    ''' ValorCapitacao is a Double. An equality test between its two halves can report a difference
    ''' that is only binary rounding.
    ''' </summary>
    Public Property ValorCapitacao_Inicial As Double
    Public Property NumeroElementosAgregado_Inicial As Integer
    Public Property FichaIncompleta_Inicial As Boolean
    Public Property AlunoNEE_Inicial As Boolean
    Public Property EmprestimoLivros_Inicial As Boolean
    Public Property SemLivros_Inicial As Boolean
    Public Property Institucionalizado_Inicial As Boolean
    Public Property Rsi_Inicial As Boolean
    Public Property TemIrmaos_Inicial As Boolean
    Public Property Observacoes_Inicial As String
    Public Property NaoAtribuirAse_Inicial As Boolean
    Public Property AnoEscolar_Atual As String
    Public Property NomeTurma_Atual As String
    Public Property Escalao_Atual As String
    Public Property EscAbonoFamilia_Atual As Integer
    Public Property MudouEscalaoManual_Atual As Boolean
    Public Property ValorCapitacao_Atual As Double
    Public Property NumeroElementosAgregado_Atual As Integer
    Public Property FichaIncompleta_Atual As Boolean
    Public Property AlunoNEE_Atual As Boolean
    Public Property EmprestimoLivros_Atual As Boolean
    Public Property SemLivros_Atual As Boolean
    Public Property Institucionalizado_Atual As Boolean
    Public Property Rsi_Atual As Boolean
    Public Property TemIrmaos_Atual As Boolean
    Public Property Observacoes_Atual As String
    Public Property NaoAtribuirAse_Atual As Boolean
    Public Property Data As Date
    Public Property Modificador As String
    Public Property Utilizador As String
    ''' <summary>
    ''' TipoLOG is free text, so the kind of change is whatever string the caller supplied, and no
    ''' enumeration restricts it.
    ''' </summary>
    Public Property TipoLOG As String

    ''' <summary>
    ''' The constructor takes thirty-seven values by position. They are the key, the sixteen
    ''' _Inicial values, the sixteen _Atual values in the same order, and then Data, Modificador,
    ''' Utilizador and TipoLOG.
    ''' </summary>
    Public Sub New(PK_CandidaturasLog As Integer, AnoEscolar_Inicial As String, NomeTurma_Inicial As String, Escalao_Inicial As String, EscAbonoFamilia_Inicial As Integer, MudouEscalaoManual_Inicial As Boolean, ValorCapitacao_Inicial As Double, NumeroElementosAgregado_Inicial As Integer, FichaIncompleta_Inicial As Boolean, AlunoNEE_Inicial As Boolean, EmprestimoLivros_Inicial As Boolean, SemLivros_Inicial As Boolean, Institucionalizado_Inicial As Boolean, Rsi_Inicial As Boolean, TemIrmaos_Inicial As Boolean, Observacoes_Inicial As String, NaoAtribuirAse_Inicial As Boolean, AnoEscolar_Atual As String, NomeTurma_Atual As String, Escalao_Atual As String, EscAbonoFamilia_Atual As Integer, MudouEscalaoManual_Atual As Boolean, ValorCapitacao_Atual As Double, NumeroElementosAgregado_Atual As Integer, FichaIncompleta_Atual As Boolean, AlunoNEE_Atual As Boolean, EmprestimoLivros_Atual As Boolean, SemLivros_Atual As Boolean, Institucionalizado_Atual As Boolean, Rsi_Atual As Boolean, TemIrmaos_Atual As Boolean, Observacoes_Atual As String, NaoAtribuirAse_Atual As Boolean, Data As Date, Modificador As String, Utilizador As String, TipoLOG As String)
        ' Every parameter shares its property's name, so each assignment needs Me. Dropping it
        ' would assign the parameter to itself and leave the property at its default.
        Me.PK_CandidaturasLog = PK_CandidaturasLog
        Me.AnoEscolar_Inicial = AnoEscolar_Inicial
        Me.NomeTurma_Inicial = NomeTurma_Inicial
        Me.Escalao_Inicial = Escalao_Inicial
        Me.EscAbonoFamilia_Inicial = EscAbonoFamilia_Inicial
        Me.MudouEscalaoManual_Inicial = MudouEscalaoManual_Inicial
        Me.ValorCapitacao_Inicial = ValorCapitacao_Inicial
        Me.NumeroElementosAgregado_Inicial = NumeroElementosAgregado_Inicial
        Me.FichaIncompleta_Inicial = FichaIncompleta_Inicial
        Me.AlunoNEE_Inicial = AlunoNEE_Inicial
        Me.EmprestimoLivros_Inicial = EmprestimoLivros_Inicial
        Me.SemLivros_Inicial = SemLivros_Inicial
        Me.Institucionalizado_Inicial = Institucionalizado_Inicial
        Me.Rsi_Inicial = Rsi_Inicial
        Me.TemIrmaos_Inicial = TemIrmaos_Inicial
        Me.Observacoes_Inicial = Observacoes_Inicial
        Me.NaoAtribuirAse_Inicial = NaoAtribuirAse_Inicial
        ' The _Atual block repeats the _Inicial order. A misplaced argument in one half would
        ' therefore show up as a false change against the other half.
        Me.AnoEscolar_Atual = AnoEscolar_Atual
        Me.NomeTurma_Atual = NomeTurma_Atual
        Me.Escalao_Atual = Escalao_Atual
        Me.EscAbonoFamilia_Atual = EscAbonoFamilia_Atual
        Me.MudouEscalaoManual_Atual = MudouEscalaoManual_Atual
        Me.ValorCapitacao_Atual = ValorCapitacao_Atual
        Me.NumeroElementosAgregado_Atual = NumeroElementosAgregado_Atual
        Me.FichaIncompleta_Atual = FichaIncompleta_Atual
        Me.AlunoNEE_Atual = AlunoNEE_Atual
        Me.EmprestimoLivros_Atual = EmprestimoLivros_Atual
        Me.SemLivros_Atual = SemLivros_Atual
        Me.Institucionalizado_Atual = Institucionalizado_Atual
        Me.Rsi_Atual = Rsi_Atual
        Me.TemIrmaos_Atual = TemIrmaos_Atual
        Me.Observacoes_Atual = Observacoes_Atual
        Me.NaoAtribuirAse_Atual = NaoAtribuirAse_Atual
        ' The last four values describe the change itself rather than the application.
        Me.Data = Data
        Me.Modificador = Modificador
        Me.Utilizador = Utilizador
        Me.TipoLOG = TipoLOG
    End Sub

End Class
End Namespace
