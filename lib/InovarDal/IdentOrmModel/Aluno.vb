Imports ServiceStack.DataAnnotations

Namespace IdentOrmModel

    ''' <summary>Extra data of a student's parent (IdParentesco 1 father, 2 mother).</summary>
    Public Class Filiacao
        Inherits OrmBaseWithStatus

        Public Property IdAluno As Integer
        Public Property IdParentesco As Integer
        Public Property Funcao As String
        Public Property TelefoneLocalTrabalho As String
        Public Property ValidadeDocIdent As Date?
    End Class

    ''' <summary>Extra data of an enrolment in one application (transport, payment plan, boarding).</summary>
    Public Class MatriculaDadosExtra
        Inherits OrmBaseWithStatus

        Public Property IdMatricula As Integer
        ''' <summary>The AppItem of the enrolment.</summary>
        Public Property AppItem As Integer
        Public Property InicioViagem As String
        Public Property Motorista As String
        Public Property TransportePrivado As Integer?
        Public Property OpcaoPagamento As Integer?
        Public Property TipoInscricaoAluno As Integer?
        Public Property ViveComPais As Boolean?
        Public Property EscolaFrequentouAnoAnterior As String
        Public Property NivelAnterior As String
    End Class

    ''' <summary>A resource (a digital school kit, ...) lent to a student.</summary>
    Public Class EmprestimoRecursos
        Inherits OrmBase

        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer?
        Public Property IdIniciativa As Integer
        Public Property Estado As Integer
        Public Property DataRececao As Date?
        Public Property DataDevolucao As Date?
        Public Property Observacoes As String

        Public Sub New()
        End Sub

        Public Sub New(id As Integer, idAluno As Integer, anoLetivo As Integer?, idIniciativa As Integer, estado As Integer, dataRececao As Date?, dataDevolucao As Date?, observacoes As String)
            Me.Id = id
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.IdIniciativa = idIniciativa
            Me.Estado = estado
            Me.DataRececao = dataRececao
            Me.DataDevolucao = dataDevolucao
            Me.Observacoes = observacoes
        End Sub
    End Class

    ''' <summary>The student app's settings: the school year each kind of teaching shows (one row).</summary>
    Public Class AppAlunoConfiguracao
        Inherits OrmBase

        Public Property AnoLetivoRegular As Integer
        Public Property AnoLetivoProfissional As Integer
        Public Property AnoLetivoRecorrente As Integer
    End Class

    ''' <summary>A message to the guardian about a lesson of the timetable.</summary>
    Public Class HorarioMensagemEE
        Inherits OrmBase

        Public Property Fk_Disciplina As Integer
        Public Property Fk_OfertaTurno As Integer
        Public Property Fk_Turma As Integer
        Public Property Fk_Aluno As Integer
        Public Property Fk_Matricula As Integer
        Public Property Dia As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property AplicacaoOrigem As Integer
        Public Property Mensagem As String
        Public Property Lida As Boolean
    End Class

    ''' <summary>A change made to an enrolment: its details as a JSON list of texts.</summary>
    Public Class MatriculaLog
        Inherits OrmBase

        Public Property FK_Aluno As Integer
        Public Property FK_Matricula As Integer
        Public Property App As Integer
        Public Property Tipo As Integer
        Public Property Detalhe As String
        Public Property Ip As String
    End Class

    ''' <summary>A log entry kept for good: a value (usually JSON) under a kind of log.</summary>
    Public Class LogPermanente
        Inherits OrmBase

        Public Property TipoLog As String
        Public Property LogValue As String
    End Class

    ''' <summary>The MEGA parameter of an enrolment line.</summary>
    Public Class ParametroMega
        Inherits OrmBase

        Public Property AplicacaoOrigem As Integer
        Public Property IdLinhaMatricula As Integer
        Public Property Parametro As String
        Public Property Selector As Integer

        ''' <summary>IdLinhaMatricula under the SubSonic-style name some callers use.</summary>
        Public ReadOnly Property Fk_LinhaMatricula As Integer
            Get
                Return IdLinhaMatricula
            End Get
        End Property

        ''' <summary>The parameter as a code (an exam's code, as the basic-education exam sheets keep it there); 0 when it is no number.</summary>
        Public ReadOnly Property Codigo As Integer
            Get
                Dim n As Integer
                Return If(Integer.TryParse(If(Parametro, "").Trim(), n), n, 0)
            End Get
        End Property
    End Class

    ''' <summary>An e-mail sent about a recovery exam.</summary>
    Public Class EmailLogProvasRecuperacao
        Inherits OrmBase

        Public Property IdProvaRecuperacao As Integer
        Public Property IdEmail As Integer
    End Class

    ''' <summary>How many lessons of a discipline (offer) are expected in an evaluation moment (basic-education database).</summary>
    <[Alias]("M_PrevistasSemestral")>
    Public Class PrevistasSemestral
        Inherits OrmBase

        Public Property IdOfertaTurno As Integer
        Public Property IdMomento As Integer
        Public Property Contagem As Integer
        Public Property Bloqueado As Boolean
    End Class

End Namespace
