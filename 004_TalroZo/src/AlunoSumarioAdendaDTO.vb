''' <summary>
''' Holds one student's data for an addendum as plain properties with no logic. Data and DataEntrega
''' are nullable and may be Nothing.
''' </summary>
Public Class AlunoSumarioAdendaDTO
    Public Property Id As Integer
    Public Property IdAluno As Integer
    Public Property Data As Date?
    Public Property Nome As String
    Public Property Processo As Integer
    Public Property Numero As Integer
    Public Property IdMatricula As Integer
    Public Property IdTurma As Integer
    Public Property IdOfertaTurno As Integer
    Public Property AlunoExtra As Boolean
    Public Property IsMensagensEncerradas As Boolean

    Public Property DataEntrega As Date?


    Public Property TemMensagens As Boolean
    ''' <summary>
    ''' Starts as SemMensagens on each new instance until it is set.
    ''' </summary>
    Public Property EstadoConversa As AdendaEstadoConversa = AdendaEstadoConversa.SemMensagens
End Class
